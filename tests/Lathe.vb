Imports System.Reflection

''' <summary>
''' The steps a user takes before a run, through the program's own windows: NC system in
''' 设置机床及数控系统, blank 85/200/80/150 in 设置毛坯及工件坐标系, NC start, tool to the reference
''' point; then a program typed in a new program window, saved (formatted and checked) and run.
''' </summary>
Public Module Lathe
    Friend Function Forms() As SimuNCLathe2009.My.MyProject.MyForms
        Return SimuNCLathe2009.My.MyProject.Forms
    End Function

    Public Sub Prepare(ByVal nc As Integer)
        Dim f As frmMain = UI.Main()
        Dim lathe As frmLathe = Forms.frmLathe
        lathe.Show()
        CType(lathe.Controls.Find("_Option3_" & nc, True)(0), RadioButton).Checked = True
        lathe.RadioButton3.Checked = True
        lathe.Button1.PerformClick()
        If frmMain.bDn = 0 Then
            f.m11.PerformClick()
            Dim blank As Form2 = Forms.Form2
            blank.TextBox1.Text = "85" : blank.TextBox2.Text = "200" : blank.TextBox3.Text = "80" : blank.TextBox4.Text = "150"
            blank.Button1.PerformClick()
        End If
        ' NC start with a blank set enables 刀具回参考点.
        If frmMain.Ready Then f.Command2.PerformClick()
        f.Command2.PerformClick()
        f.Command1.PerformClick()
    End Sub

    ''' <summary>
    ''' 简单G指令程序演示: loads the demo program into a new program window and runs it in the 自动
    ''' mode, then closes the demo window.
    ''' </summary>
    Public Sub RunDemo(ByVal demo As String)
        Dim f As frmMain = UI.Main()
        f.gnrl.PerformClick()
        Dim demos As simperG = Forms.simperG
        demos.ListBox1.SelectedItem = demo
        demos.Button1.PerformClick()
        SelectMode(f._Option1_3)
        f.Command4.PerformClick()
        demos.Close()
    End Sub

    ''' <summary>
    ''' Runs body with the finished part set to X20, so the blank stays black around a contour, and
    ''' at 正常速度, which draws the cuts in the picture; both are set back afterwards.
    ''' </summary>
    Public Sub OnBlackBlank(ByVal body As Action)
        Dim f As frmMain = UI.Main()
        Dim blank As Form2 = Forms.Form2
        f.m11.PerformClick()
        blank.TextBox3.Text = "20"
        blank.Button1.PerformClick()
        f.Command1.PerformClick()
        Forms.frmLathe.RadioButton1.Checked = True
        Try
            body()
        Finally
            Forms.frmLathe.RadioButton3.Checked = True
            f.m11.PerformClick()
            blank.TextBox3.Text = "80"
            blank.Button1.PerformClick()
        End Try
    End Sub

    ''' <summary>
    ''' Chooses a mode (手动, MDI, 单段, 自动) as a click does, also when it is chosen already:
    ''' the choice enables 运行.
    ''' </summary>
    Public Sub SelectMode(ByVal mode As RadioButton)
        mode.Checked = False
        mode.Checked = True
    End Sub

    ''' <summary>
    ''' Saves the program (and any subprograms, name and text) in a new folder and runs it in the
    ''' 自动 mode. Returns the program window.
    ''' </summary>
    Public Function RunProgram(ByVal nc As Integer, ByVal text As String, ParamArray subs() As String) As frmPrg
        Prepare(nc)
        Dim f As frmMain = UI.Main()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(dir)
        For i As Integer = 0 To subs.Length - 1 Step 2
            IO.File.WriteAllText(IO.Path.Combine(dir, subs(i)), subs(i + 1).Replace(vbLf, vbCrLf))
        Next
        Dim prg As frmPrg = TypeProgram(text, f._Option1_3, IO.Path.Combine(dir, "main.cnc"))
        f.Command4.PerformClick()
        Return prg
    End Function

    ''' <summary>
    ''' Answers the next save dialog as a user does: types the full file name and presses 保存. The
    ''' question whether to replace an existing file is left out, as if answered yes.
    ''' </summary>
    Public Sub SaveAs(ByVal dialog As SaveFileDialog, ByVal fileName As String)
        dialog.OverwritePrompt = False
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim answer As Action = Nothing
        ' The press is posted, not made in the timer's tick, so the message box it brings is answered.
        answer = Sub()
                     Dim form As Form = GetType(FileDialog).GetField("form", flags).GetValue(dialog)
                     If Not form.Visible Then UI.Later(answer) : Exit Sub
                     CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox).Text = fileName
                     form.BeginInvoke(New Action(AddressOf CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button).PerformClick))
                 End Sub
        UI.Later(answer)
    End Sub

    ''' <summary>
    ''' Types the program in a new program window, saves it (to a new temporary file when no name
    ''' is given) and chooses the mode.
    ''' </summary>
    Public Function TypeProgram(ByVal text As String, ByVal mode As RadioButton, Optional ByVal fileName As String = Nothing) As frmPrg
        Dim f As frmMain = UI.Main()
        f.mf1.PerformClick()
        f.frmPrg1.prgFileName = If(fileName, IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName()))
        f.frmPrg1.TextBox1.Text = text
        f.frmPrg1.Button2.PerformClick()
        SelectMode(mode)
        Return f.frmPrg1
    End Function
End Module
