''' <summary>
''' Shows a step-by-step usage guide for the lathe simulator in one text box when the window loads.
''' It covers everything from login and machine setup to running, pausing and measuring.
''' </summary>
Public Class FrmHelp
    Private Sub FrmHelp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The lines are joined with vbCrLf because a Windows multiline TextBox breaks lines only
        ' at a carriage return followed by a line feed.
        TextBox1.Text = "数控车床通用模拟系统的使用步骤：" & vbCrLf & vbCrLf & _
            "1. 设置→用户登录：试用次数用完后，用注册码或按guest用户登录。" & vbCrLf & _
            "2. 设置→设置机床及数控系统：选择数控系统、前刀架或后刀架及模拟速度。" & vbCrLf & _
            "3. 设置→设置毛坯及工件坐标系：输入毛坯及成品的直径和长度，工件零点在毛坯右端面中心。" & vbCrLf & _
            "4. 设置→设置刀具：为T01-T08选择刀具类型。" & vbCrLf & _
            "5. 点击《数控系统启动》，再点击《刀具回参考点》。" & vbCrLf & _
            "6. 选择工作方式：" & vbCrLf & _
            "   手动：用方向键移动刀具，每次0.5mm，按住Shift每次2mm；" & vbCrLf & _
            "   MDI：在输入框中输入一个程序段；" & vbCrLf & _
            "   单段：每按一次《运行》执行一个程序段；" & vbCrLf & _
            "   自动：按《运行》执行整个程序。" & vbCrLf & _
            "7. 文件→创建新文件或选择或编辑已有文件：编辑程序，《保存》时按所选数控系统排版并检查。" & vbCrLf & _
            "8. 点击《运行》。运行中可《暂停》/《继续》，《急停》后点击《恢复》和《刀具回参考点》，" & vbCrLf & _
            "   《复位》在下一程序段停止运行。" & vbCrLf & vbCrLf & _
            "测量与查看：右击图形显示光标点的X、Z坐标；宏变量值显示宏程序计算的结果。"
    End Sub
End Class
