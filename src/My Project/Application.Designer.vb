Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Observation.Form_Grund
        End Sub
    End Class
End Namespace
