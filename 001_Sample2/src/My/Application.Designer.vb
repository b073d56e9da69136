Namespace My

    ' With MyType WindowsForms the compiler supplies the rest of MyApplication and its Main;
    ' this part names the form the program starts with.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Sample2.Form1
        End Sub
    End Class

End Namespace
