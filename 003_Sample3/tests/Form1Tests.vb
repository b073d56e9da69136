' Drives Form1 as the program builds it, with a plain file in a fresh folder as port 1.
<Collection("Form1")>
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly form As New Sample3.Form1()

    Public Sub New()
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Function Find(ByVal name As String) As Object
        Return form.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' The waiting text is written to COM1 before opening, so it is already there for the stub's
    ''' first poll.
    ''' </summary>
    Private Function OpenPort1(ByVal waiting As String) As AxMSCommLib.AxMSComm
        File.WriteAllText("COM1", waiting)
        Find("OpenPort").PerformClick()
        Return Find("COMM")
    End Function

    <Fact>
    Public Sub OpenPortOpensPort1At19200()
        Dim comm As AxMSCommLib.AxMSComm = OpenPort1("")
        Assert.True(comm.PortOpen)
        Assert.Equal(1S, comm.CommPort)
        Assert.Equal("19200,N,8,1", comm.Settings)
        Assert.False(Find("OpenPort").Enabled)
        Assert.True(Find("ClosePort").Enabled)
    End Sub

    <Fact>
    Public Sub ClosePortClosesAndSwapsTheButtons()
        Dim comm As AxMSCommLib.AxMSComm = OpenPort1("")
        Find("ClosePort").PerformClick()
        Assert.False(comm.PortOpen)
        Assert.True(Find("OpenPort").Enabled)
        Assert.False(Find("ClosePort").Enabled)
    End Sub

    <Fact>
    Public Sub ReceivedDataShowsInTheDataBox()
        OpenPort1("pomiar 42" & vbCr)
        ' Data appears only when the stub's 20 ms poll timer ticks, so messages are pumped until
        ' the box fills or five seconds pass.
        Dim deadline As Date = Date.Now.AddSeconds(5)
        While Find("RSData").Text = "" AndAlso Date.Now < deadline
            Application.DoEvents()
        End While
        Assert.Equal("pomiar 42" & vbCr, Find("RSData").Text)
    End Sub

    <Fact>
    Public Sub DataArrivingInTwoChunksShowsWhole()
        ' Only the first seven characters are in the file when the port opens.
        OpenPort1("pomiar ")
        Dim deadline As Date = Date.Now.AddSeconds(5)
        ' The same deadline bounds both waits, five seconds in total.
        While Find("RSData").Text = "" AndAlso Date.Now < deadline
            Application.DoEvents()
        End While
        ' On a regular file the stub's FIONREAD check counts bytes past its read position, so text
        ' appended now is picked up on a later tick.
        File.AppendAllText("COM1", "42" & vbCr)
        ' Waits for length ten: the seven characters of "pomiar ", then "42" and the carriage
        ' return.
        While Find("RSData").Text.Length < 10 AndAlso Date.Now < deadline
            Application.DoEvents()
        End While
        ' The box must hold both chunks joined, not only the last.
        Assert.Equal("pomiar 42" & vbCr, Find("RSData").Text)
    End Sub

    <Fact>
    Public Sub FailedOpenShowsTheMessageAndKeepsTheButtons()
        Dim caption As String = Nothing
        ' No COM1 file exists, so the open fails; the timer closes any other form that opens
        ' during the click and records its caption.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                        If shown IsNot form Then caption = shown.Text : shown.Close()
                                    Next
                                End Sub
        closer.Start()
        Find("OpenPort").PerformClick()
        closer.Stop()
        Assert.Equal("Sample2", caption)
        Assert.True(Find("OpenPort").Enabled)
        Assert.False(Find("ClosePort").Enabled)
    End Sub
End Class
