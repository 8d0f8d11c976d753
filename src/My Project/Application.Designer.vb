Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ZoneDial_Status_Window.Main
        End Sub
    End Class
End Namespace
