Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.SaveMySettingsOnExit = True
            Me.MainForm = Global.SimuNCLathe2009.frmMain
        End Sub
    End Class
End Namespace
