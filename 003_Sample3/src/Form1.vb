Public Class Form1

    Private Sub OpenPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenPort.Click
        Try
            COMM.CommPort = 1                                   'numer portu
            COMM.Settings = "19200,N,8,1"
            ' RThreshold 1 raises a receive event for each arriving character; 0 would stop OnComm
            ' receive events entirely.
            COMM.RThreshold = 1
            COMM.InputMode = MSCommLib.InputModeConstants.comInputModeText
            COMM.Handshaking = MSCommLib.HandshakeConstants.comNone

            ' InputLen 0 makes each Input read return the whole receive buffer.
            COMM.InputLen = 0

            If COMM.PortOpen = False Then
                COMM.PortOpen = True 'otworzenie portu
                OpenPort.Enabled = False
                ClosePort.Enabled = True
            End If

        Catch ex As Exception

            MsgBox("Niewłaściwy numer portu...", MsgBoxStyle.Critical, "Sample2")

        End Try

    End Sub

    Private Sub ClosePort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClosePort.Click
        Try
            If COMM.PortOpen Then 'gdy port otwarty - sprawdzenie
                COMM.PortOpen = False 'zamknięcie portu
                OpenPort.Enabled = True
                ClosePort.Enabled = False
            End If

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sample2")

        End Try
    End Sub

    Private Sub COMM_OnComm(ByVal sender As Object, ByVal e As System.EventArgs) Handles COMM.OnComm

        Dim RxInfo As String = ""                        'zmienna pomocnicza
        Dim Mask As Short = COMM.CommEvent               'pobranie liczby - kodu

        Select Case Mask

            Case MSCommLib.CommEventConstants.comEvReceive

                RxInfo = COMM.Input                          'odczyt z bufora wejściowego
            Case Else
        End Select

        ' Received text is appended; a non-receive event leaves RxInfo empty and the field as it is.
        RSData.Text &= RxInfo
    End Sub

End Class
