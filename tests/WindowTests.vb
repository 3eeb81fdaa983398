''' <summary>
''' Drives the lathe simulator's windows through their buttons and menu items inside UI.Run,
''' checking form visibility, shared frmMain fields, captured messages and pixels of the frmMain.bm
''' bitmap. Tool tests convert a workpiece point to a pixel as (coordinate + offset) × per, with
''' offL along Z and offHD for the spindle axis row, and probe red tool pixels near it. Tests that
''' change shared settings such as MdlVar.Log, the tool post or station 1's tool put them back
''' afterwards so later tests start from the defaults.
''' </summary>
Public Class WindowTests
    <Fact>
    Public Sub BlankSetupRefusesAnEmptyFieldThenDrawsTheBlankAtTheWorkZero()
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   f.m11.PerformClick()
                   Dim blank As Form2 = Forms.Form2
                   ' The second field is left empty, so Button1 must refuse with the message and
                   ' keep the dialog open.
                   blank.TextBox1.Text = "50" : blank.TextBox2.Text = "" : blank.TextBox3.Text = "45" : blank.TextBox4.Text = "100"
                   blank.Button1.PerformClick()
                   Assert.Contains("请输入大于0的毛坯及成品尺寸！", UI.Messages)
                   Assert.True(blank.Visible)
                   blank.TextBox2.Text = "120"
                   blank.Button1.PerformClick()
                   Assert.False(blank.Visible)
                   ' offL takes the 120 entered in the second field once the dialog accepts.
                   Assert.Equal(120.0F, frmMain.offL)
                   ' The blank's right end face on the axis reads X0 Z0; just inside it is black.
                   Dim x As Integer = CInt((0 + frmMain.offL) * frmMain.per)
                   Dim y As Integer = CInt(frmMain.offHD * frmMain.per)
                   ' Two pixels left of the end face and 24 scaled units above the axis row lies
                   ' inside a blank 50 across, whose radius is 25.
                   Assert.Equal(Color.Black.ToArgb(), frmMain.bm.GetPixel(x - 2, y - CInt(24 * frmMain.per)).ToArgb())
                   ' Two pixels right of the end face on the axis is past the blank, so it must
                   ' not be black.
                   Assert.NotEqual(Color.Black.ToArgb(), frmMain.bm.GetPixel(x + 2, y).ToArgb())
                   f.Command1.PerformClick()
                   Assert.True(frmMain.Lref > 0 And frmMain.Dref > 50)
                   ' txtDnow shows the reference diameter, compared to two decimal places.
                   Assert.Equal(frmMain.Dref, CSng(f.txtDnow.Text), 2)
                   f.m11.PerformClick()
                   ' The dialog is opened again and confirmed with a second set of sizes; nothing
                   ' is asserted about it.
                   blank.TextBox1.Text = "85" : blank.TextBox2.Text = "200" : blank.TextBox3.Text = "80" : blank.TextBox4.Text = "150"
                   blank.Button1.PerformClick()
               End Sub)
    End Sub

    <Fact>
    Public Sub ToolWindowChangesTheStationsToolAndTheOutlineIsDrawn()
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   Forms.frmLathe.RadioButton1.Checked = True
                   Try
                       ' Station 1 is the current tool.
                       SelectMode(f._Option1_1)
                       f.TextBox1.Text = "T0101"
                       f.Command4.PerformClick()
                       f.Command1.PerformClick()
                       ' Pixel of the reference point: Z = Lref and radius Dref / 2, each shifted
                       ' by its offset and scaled by per.
                       Dim x As Integer = CInt((frmMain.Lref + frmMain.offL) * frmMain.per)
                       Dim y As Integer = CInt((frmMain.Dref / 2 + frmMain.offHD) * frmMain.per)
                       ' The turning tool's body runs away from the axis, the boring bar's along Z.
                       chooseT01("90度外园刀")
                       Assert.True(red(x + 5, y + 20), "turning tool")
                       chooseT01("90度内孔刀")
                       ' Index 0 of selTools holds the tool chosen for station 1.
                       Assert.Equal("90度内孔刀", ClsTool.selTools(0))
                       Assert.True(red(x + 40, y - 5), "boring bar")
                       ' The old body's pixel is no longer red, so the redraw clears the previous
                       ' tool.
                       Assert.False(red(x + 5, y + 20), "turning tool erased")
                       ' An MDI block T0202 changes the drawn tool to station 2's thread tool.
                       SelectMode(f._Option1_1)
                       f.TextBox1.Text = "T0202"
                       f.Command4.PerformClick()
                       Assert.True(red(x - 3, y + 20), "thread tool")
                       ' Station 1 is selected again so the rear post check sees the turning tool.
                       f.TextBox1.Text = "T0101"
                       f.Command4.PerformClick()
                       ' 后刀架 draws the tool mirrored about the spindle axis.
                       Forms.frmLathe.Option2.Checked = True
                       chooseT01("90度外园刀")
                       ' Mirroring a row about the axis row gives 2 × axisRow − row; with an axis
                       ' row of 100 and y = 110, row y + 20 = 130 maps to 200 − 110 − 20 = 70.
                       Assert.True(red(x + 5, CInt(2 * frmMain.offHD * frmMain.per) - y - 20), "rear post")
                   Finally
                       Forms.frmLathe.Option1.Checked = True
                       chooseT01("90度外园刀")
                       Forms.frmLathe.RadioButton3.Checked = True
                   End Try
               End Sub)
    End Sub

    Private Shared Function red(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' ARGB integers are compared because Color equality also compares the named state, and
        ' GetPixel returns an unnamed colour.
        Return frmMain.bm.GetPixel(x, y).ToArgb() = Color.Red.ToArgb()
    End Function

    Private Shared Sub chooseT01(ByVal tool As String)
        ' m12 opens the tool window; the tool is picked by its list text and confirmed with
        ' Button1.
        UI.Main().m12.PerformClick()
        Forms.frmTool.ComboBox1.SelectedItem = tool
        Forms.frmTool.Button1.PerformClick()
    End Sub

    <Fact>
    Public Sub LoginRefusesAWrongCodeAndGuestLoginOpensTheBlankSetup()
        UI.Run(Sub()
                   Dim f As frmMain = UI.Main()
                   ' MdlVar.Log is saved here and restored at the end.
                   Dim trial As Boolean = MdlVar.Log
                   ' With Log off, m11 must show the login message and open the login window
                   ' instead of the blank dialog.
                   MdlVar.Log = False
                   f.m11.PerformClick()
                   Assert.Contains("请在登录窗口登录！", UI.Messages)
                   Dim login As frmlog = Forms.frmlog
                   Assert.True(login.Visible)
                   Assert.StartsWith("序列号：SN", login.Label1.Text)
                   login.TextBox1.Text = "123"
                   ' A wrong code leaves isReged false and the window open.
                   login.Button1.PerformClick()
                   Assert.False(CLSLog.isReged)
                   Assert.True(login.Visible)
                   ' Button2 logs in as a guest, which sets tmpLog and starts Timer1.
                   login.Button2.PerformClick()
                   Assert.True(MdlVar.tmpLog)
                   Assert.True(f.Timer1.Enabled)
                   f.m11.PerformClick()
                   Assert.True(Forms.Form2.Visible)
                   Forms.Form2.Button2.PerformClick()
                   ' The timer and guest flag are reset so no login state carries into other
                   ' tests.
                   f.Timer1.Stop()
                   MdlVar.tmpLog = False
                   MdlVar.Log = trial
               End Sub)
    End Sub

    <Fact>
    Public Sub MacroVariableWindowListsWhatAProgramSet()
        UI.Run(Sub()
                   RunProgram(0, "G00 X90 Z5" & vbLf & "#7=12.5" & vbLf & "M30")
                   UI.Main().宏变量值ToolStripMenuItem.PerformClick()
                   ' Each entry in the list reads "#n = value".
                   Assert.Contains("#7 = 12.5", Forms.frmVar.ListBox1.Items.Cast(Of String)())
                   Forms.frmVar.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveDialogWritesTheWholeTextInTheChosenEncodingOverALongerFile()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   f.mf1.PerformClick()
                   Dim prg As frmPrg = f.frmPrg1
                   ' The file is then read back as UTF-8, so this option is expected to save in
                   ' that encoding.
                   prg.RadioButton2.Checked = True
                   prg.TextBox1.Text = "(注释)" & vbLf & "G00 X90 Z5" & vbLf & "M30"
                   ' The file is first filled with 500 characters, more than the program, so any
                   ' leftover tail would make the read-back differ.
                   IO.File.WriteAllText(path, New String("X"c, 500))
                   SaveAs(prg.SaveFileDialog1, path)
                   prg.Button2.PerformClick()
                   Assert.Equal(path, prg.prgFileName)
                   Assert.Contains("(注释)", prg.TextBox1.Text)
                   Assert.Equal(prg.TextBox1.Text, IO.File.ReadAllText(path, Text.Encoding.UTF8))
                   ' The UG window's save writes its G code the same way.
                   f.UGNX刀轨文件ToolStripMenuItem.PerformClick()
                   Dim ug As frmUG = Forms.frmUG
                   ug.TextBox1.Text = "TOOLNO/1" & vbLf & "RAPID" & vbLf & "GOTO/45.0,0.0,5.0" & vbLf & "END-OF-PATH"
                   ' Button1 turns the tool path text into G code in the same TextBox1.
                   ug.Button1.PerformClick()
                   IO.File.WriteAllText(path, New String("X"c, 500))
                   SaveAs(ug.SaveFileDialog1, path)
                   ug.Button2.PerformClick()
                   ' The UG window's file is read back with Encoding.Default.
                   Assert.Equal(ug.TextBox1.Text, IO.File.ReadAllText(path, Text.Encoding.Default))
                   ug.Close()
               End Sub)
    End Sub

    <Theory>
    <InlineData(0, "T0202", "G02 X60 Z-10 R10.0", "G32 X60 Z-30 F1.5", "M30")>
    <InlineData(3, "T2 D2", "G2 X60 Z-10 CR=10.0", "G33 X60 Z-30 K1.5", "M2")>
    Public Sub UgToolpathBecomesAProgramForTheChosenSystem(ByVal nc As Integer, ByVal tool As String, ByVal arc As String, ByVal thread As String, ByVal last As String)
        ' The CIRCLE record gives centre (20, 0, −10), axis (0, 1, 0) and radius 10. Its end
        ' GOTO/30.0,0.0,−10.0 becomes X60 Z−10, so the first coordinate is doubled, and lead 1.5
        ' becomes F1.5 or K1.5.
        Dim cls As String = "TOOLNO/2" & vbLf & "TURRET/FRONT,2" & vbLf & "SPINDL/RPM,500" & vbLf & "FEDRAT/MMPM,100" & vbLf &
            "RAPID" & vbLf & "GOTO/45.0,0.0,5.0" & vbLf & "GOTO/20.0,0.0,0.0" & vbLf &
            "CIRCLE/20.0,0.0,-10.0,0.0,1.0000,0.0,10.0" & vbLf & "GOTO/30.0,0.0,-10.0" & vbLf &
            "THREAD/TURN,LEAD,1.5" & vbLf & "GOTO/30.0,0.0,-30.0" & vbLf & "SPINDL/OFF" & vbLf & "END-OF-PATH"
        UI.Run(Sub()
                   Prepare(nc)
                   UI.Main().UGNX刀轨文件ToolStripMenuItem.PerformClick()
                   Dim ug As frmUG = Forms.frmUG
                   ug.TextBox1.Text = cls
                   ug.Button1.PerformClick()
                   ' The converted program's lines are separated by CRLF.
                   Dim g() As String = Split(ug.TextBox1.Text, vbCrLf)
                   ' The tool word for the chosen system appears exactly twice.
                   Assert.Equal(2, g.Count(Function(l) l = tool))
                   Assert.Contains(arc, g)
                   Assert.Contains(thread, g)
                   ' The program ends with the end code of the chosen system, M30 or M2.
                   Assert.Equal(last, g.Last())
                   ' Button4 opens the help window, whose text covers the THREAD record.
                   ug.Button4.PerformClick()
                   Assert.Contains("THREAD", Forms.frmUGHlp.TextBox1.Text)
                   Forms.frmUGHlp.Close()
                   ug.Close()
                   ' The converted program is accepted by the formatter and runs to its end.
                   RunProgram(nc, Join(g, vbLf))
                   Assert.Contains("程序运行结束！", UI.Main().TextBox2.Text)
                   ' The run stops at Z −30, the last GOTO's third coordinate.
                   Assert.Equal(-30.0F, CSng(UI.Main().txtLnow.Text), 2)
               End Sub)
    End Sub
End Class
