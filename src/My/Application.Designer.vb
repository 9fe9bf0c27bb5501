Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            ' GDI+ text: Mono's GDI text leaves the bordered auto-size labels blank.
            Global.System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(True)
            Me.MainForm = Global.LanraZo.MainFrm
        End Sub
    End Class
End Namespace
