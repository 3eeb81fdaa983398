Public Class frmTool
    '************************************************************************
    '** 功能：为刀位T01-T08选择刀具类型
    '************************************************************************
    ''' <summary>
    ''' Path of the user-defined tool outline file that ClsTool.getToolData reads.
    ''' </summary>
    Public strToolName As String

    Private Function stations() As ComboBox()
        Return New ComboBox() {ComboBox1, ComboBox2, ComboBox3, ComboBox4, ComboBox5, ComboBox6, ComboBox7, ComboBox8}
    End Function

    Private Sub frmTool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cb() As ComboBox = stations()
        For i As Short = 0 To 7
            For k As Short = 0 To 7
                cb(i).Items.Add(frmMain.clstool1.toolData1(k).Name)
            Next
            cb(i).SelectedItem = ClsTool.selTools(i)
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The old outline is erased before the station table changes, then the current tool is
        ' drawn with its new type.
        If frmMain.gr IsNot Nothing Then frmMain.clstool1.hideTool(mT, Dnow, Lnow)
        Dim cb() As ComboBox = stations()
        For i As Short = 0 To 7
            ClsTool.selTools(i) = cb(i).SelectedItem
        Next
        If frmMain.gr IsNot Nothing Then
            frmMain.clstool1.showTool(mT, Dnow, Lnow)
            frmMain.PictureBox1.Refresh()
        End If
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
