Namespace My

    'The compiler's Windows Forms application framework starts the program through this class.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.CyleBex.Form1
        End Sub
    End Class
End Namespace
