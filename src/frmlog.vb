Public Class frmlog
    '************************************************************************
    '** 功能：用户登录（注册码或游客）
    '************************************************************************
    Private Sub frmlog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "序列号：" & GetSetting("simunclathe", "main", "SN", "")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The code must be the one the author gives for this copy's serial number; CLSLog.logFile
        ' checks the saved regN the same way at every start.
        Dim SN As String = GetSetting("simunclathe", "main", "SN", "noSN")
        If TextBox1.Text = "" OrElse TextBox1.Text <> CLSLog.regNumber(SN) Then
            MsgBox("注册码错误！请向作者索取登录资料，或按guest用户登录。")
            Exit Sub
        End If
        SaveSetting("simunclathe", "main", "regN", TextBox1.Text)
        CLSLog.isReged = True
        Log = True
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' A guest login is temporary: frmMain.Timer1 ends the session when its interval runs out.
        tmpLog = True
        frmMain.Timer1.Start()
        Me.Close()
    End Sub
End Class
