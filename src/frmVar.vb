Public Class frmVar
    '************************************************************************
    '** 功能：显示宏变量#0-#199的当前值
    '************************************************************************
    Private Sub frmVar_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.VisibleChanged
        ' Read again each time the window is shown or comes to the front, so the list follows the
        ' running program.
        ListBox1.Items.Clear()
        For i As Short = 0 To UBound(hzV)
            ListBox1.Items.Add("#" & i & " = " & hzV(i))
        Next
    End Sub
End Class
