Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SetupMouseTreiber.Form1
            ' Mono raises Load again when ShowInTaskbar changes inside Load, which would start the
            ' silent steps twice; set before the form is shown, Form1's own setting changes nothing.
            Me.MainForm.ShowInTaskbar = Not CommandLineArgs.Contains("/silent")
        End Sub
    End Class
End Namespace
