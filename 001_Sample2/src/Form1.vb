' Drives a serial port through the MSComm control COMM. Opening configures port 1 at 9600,N,8,1 in
' text mode without handshaking, and closing releases it; the two buttons swap their enabled
' state. Sending works only while the port is open.
Imports System.IO.Ports
Imports System.Threading.Thread

Public Class Form1

    Private Sub OpenPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenPort.Click
        Try
            ' Any exception in this block, including setting a property, shows the same fixed
            ' port-number message instead of the exception text.
            COMM.CommPort = 1
            COMM.Settings = "9600,N,8,1"
            COMM.RThreshold = 1
            COMM.InputMode = MSCommLib.InputModeConstants.comInputModeText
            COMM.Handshaking = MSCommLib.HandshakeConstants.comNone
            ' With InputLen at 0, a read of Input returns the whole receive buffer.
            COMM.InputLen = 0
            If COMM.PortOpen = False Then
                COMM.PortOpen = True
                OpenPort.Enabled = False
                ClosePort.Enabled = True
            End If
        Catch ex As Exception
            MsgBox("Niewłaściwy numer portu...", MsgBoxStyle.Critical, "Sample2")
        End Try
    End Sub

    Private Sub ClosePort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClosePort.Click
        Try
            If COMM.PortOpen = True Then
                COMM.PortOpen = False
                OpenPort.Enabled = True
                ClosePort.Enabled = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sample2")
        End Try
    End Sub

    Private Sub Send_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Send.Click
        If COMM.PortOpen = True Then
            ' A carriage return is appended to terminate each line; when the port is closed, the
            ' click does nothing.
            COMM.Output = RSData.Text & Chr(13)
        End If
    End Sub
End Class
