Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.LanraZo.MainFrm
        End Sub
    End Class
End Namespace
