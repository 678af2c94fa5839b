Namespace My

    'Startet die Anwendung mit PageScraperForm als Hauptformular.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PageScraperForm
        End Sub
    End Class
End Namespace
