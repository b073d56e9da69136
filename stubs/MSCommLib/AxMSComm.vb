' Stand-in for AxMSCommLib.AxMSComm, the Windows Forms wrapper of Microsoft's MSComm ActiveX
' control (mscomm32.ocx), which needs COM and Windows. Port N is the device file "COM" & N in the
' working directory (a link to a serial device or a pseudo-terminal); a timer polls it for data.
Namespace AxMSCommLib

    Public Class AxMSComm
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private Const FIONREAD As ULong = &H541B

        <DllImport("libc", SetLastError:=True)>
        Private Shared Function ioctl(ByVal fd As Integer, ByVal request As ULong, ByRef count As Integer) As Integer
        End Function

        Private port As FileStream
        Private ReadOnly poll As New Timer With {.Interval = 20}
        Private ReadOnly decoder As Decoder = Encoding.Default.GetDecoder()
        Private ReadOnly received As New StringBuilder()

        Public Property CommPort As Short
        Public Property Settings As String
        Public Property RThreshold As Short
        Public Property InputLen As Short
        Public Property InputMode As MSCommLib.InputModeConstants
        Public Property Handshaking As MSCommLib.HandshakeConstants
        Public Property OcxState As AxHost.State
        Public ReadOnly Property CommEvent As Short

        Public Event OnComm As EventHandler

        Public Sub New()
            AddHandler poll.Tick, AddressOf Poll_Tick
        End Sub

        Public Property PortOpen As Boolean
            Get
                Return port IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    ' Settings, Handshaking and InputMode are never read, so no baud rate or
                    ' framing is applied, unlike MSComm, which configures the port from Settings;
                    ' setting True again also opens a second stream where MSComm raises a
                    ' port-already-open error.
                    port = New FileStream("COM" & CommPort, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
                    poll.Start()
                ElseIf port IsNot Nothing Then
                    poll.Stop()
                    port.Dispose()
                    port = Nothing
                End If
            End Set
        End Property

        Public WriteOnly Property Output As Object
            Set(ByVal value As Object)
                ' Values go through CStr here, while MSComm's Output also takes a byte array.
                Dim bytes As Byte() = Encoding.Default.GetBytes(CStr(value))
                port.Write(bytes, 0, bytes.Length)
                port.Flush()
            End Set
        End Property

        Public ReadOnly Property Input As Object
            Get
                Dim count As Integer = If(InputLen = 0, received.Length, Math.Min(CInt(InputLen), received.Length))
                Dim text As String = received.ToString(0, count)
                received.Remove(0, count)
                Return text
            End Get
        End Property

        Private Sub Poll_Tick(ByVal sender As Object, ByVal e As EventArgs)
            Dim waiting As Integer
            If ioctl(port.SafeFileHandle.DangerousGetHandle().ToInt32(), FIONREAD, waiting) <> 0 OrElse waiting = 0 Then Return
            Dim bytes(waiting - 1) As Byte
            Dim read As Integer = port.Read(bytes, 0, waiting)
            Dim chars(decoder.GetCharCount(bytes, 0, read) - 1) As Char
            received.Append(chars, 0, decoder.GetChars(bytes, 0, read, chars, 0))
            If RThreshold > 0 AndAlso received.Length >= RThreshold Then
                _CommEvent = MSCommLib.CommEventConstants.comEvReceive
                RaiseEvent OnComm(Me, EventArgs.Empty)
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then PortOpen = False
            MyBase.Dispose(disposing)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
