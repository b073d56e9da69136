' Stand-in for the MSCommLib type library of Microsoft's MSComm ActiveX control (mscomm32.ocx),
' a Windows COM control that can't be had here: only the constants that the forms use.
Namespace MSCommLib

    Public Enum InputModeConstants
        comInputModeText = 0
    End Enum

    Public Enum HandshakeConstants
        comNone = 0
    End Enum

    Public Enum CommEventConstants
        comEvReceive = 2
    End Enum

End Namespace
