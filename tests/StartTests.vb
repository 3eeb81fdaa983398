''' <summary>
''' Switches the NC system off if it was ready, then checks that the start button enables the mode
''' options and flips its caption, that MdlVar.Log is set, and that 找不到登录文件 never appeared.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowStartsInsideTheTrialAndNcSystemStartEnablesTheModes()
        UI.Run(Sub()
                   Dim f As frmMain = UI.Main()
                   Assert.True(MdlVar.Log)
                   If frmMain.Ready Then f.Command2.PerformClick()
                   Assert.Equal("数控系统启动", f.Command2.Text)
                   Assert.False(f._Option1_3.Enabled)
                   f.Command2.PerformClick()
                   Assert.True(frmMain.Ready)
                   Assert.True(f._Option1_3.Enabled)
                   Assert.Equal("数控系统关闭", f.Command2.Text)
               End Sub)
        Assert.DoesNotContain("找不到登录文件，程序运行可能不正常！", UI.Messages)
    End Sub
End Class
