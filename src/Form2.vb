Public Class Form2
    '************************************************************************
    '** 功能：设置毛坯、成品尺寸及工件坐标系
    '************************************************************************
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim v(3) As Single
        Dim txt() As TextBox = {TextBox1, TextBox2, TextBox3, TextBox4}
        For i As Short = 0 To 3
            If Not IsNumeric(txt(i).Text) OrElse CSng(txt(i).Text) <= 0 Then
                MsgBox("请输入大于0的毛坯及成品尺寸！")
                txt(i).Focus()
                Exit Sub
            End If
            v(i) = CSng(txt(i).Text)
        Next
        frmMain.bDn = v(0) : frmMain.bLn = v(1) : frmMain.bDn_in = v(2) : frmMain.bLn_in = v(3)
        ' The work zero is the blank's right end face, the spindle axis lies at mid-height, and the
        ' scale leaves room right of and beside the blank for the reference point.
        With frmMain.PictureBox1
            frmMain.per = Math.Min(0.6 * .Width / frmMain.bLn, 0.6 * .Height / frmMain.bDn)
            frmMain.offHD = .Height / 2 / frmMain.per
        End With
        frmMain.offL_0 = frmMain.bLn
        frmMain.offL = frmMain.offL_0
        frmMain.drawWk()
        ' With the NC system started, homing is allowed once the blank is set.
        If frmMain.Ready Then
            frmMain.Command1.Enabled = True
            frmMain.Command1.BackColor = Color.Lime
        End If
        Me.Hide()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Hide()
    End Sub

    Private Sub Form2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing only hides the window, so CheckBox1 keeps its state on the default instance.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
