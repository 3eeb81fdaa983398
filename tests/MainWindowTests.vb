Imports System.ComponentModel
Imports System.Reflection

Public Class MainWindowTests
    ''' <summary>
    ''' Finds a non-public instance method by name whose single parameter has exactly the runtime
    ''' type of args and invokes it, so protected handlers such as OnKeyDown or OnMouseClick run as
    ''' if the control had received the event.
    ''' </summary>
    Private Shared Sub raise(ByVal target As Object, ByVal onEvent As String, ByVal args As EventArgs)
        target.GetType().GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

    <Fact>
    Public Sub ManualModeArrowKeysMoveTheToolHalfAMillimetreOrTwoWithShift()
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   ' Option 0 makes the arrow keys jog the tool; Dnow and Lnow are read before any
                   ' key to give the base of the expected values.
                   SelectMode(f._Option1_0)
                   Dim d0 As Single = moveType.Dnow, l0 As Single = moveType.Lnow
                   raise(f, "OnKeyDown", New KeyEventArgs(Keys.Down))
                   raise(f, "OnKeyDown", New KeyEventArgs(Keys.Left))
                   ' The first Left press, right after Down, leaves Lnow at l0; only the second
                   ' moves it, by 0.5.
                   Assert.Equal(l0, moveType.Lnow)
                   raise(f, "OnKeyDown", New KeyEventArgs(Keys.Left))
                   Assert.Equal(l0 - 0.5F, moveType.Lnow, 3)
                   raise(f, "OnKeyDown", New KeyEventArgs(Keys.Up))
                   raise(f, "OnKeyDown", New KeyEventArgs(Keys.Up Or Keys.Shift))
                   ' The D reading after Down, Up and Shift+Up is checked only as the total d0 -
                   ' 2; precision 3 rounds both sides to three decimals.
                   Assert.Equal(d0 - 2, moveType.Dnow, 3)
                   Assert.Equal(moveType.Lnow, CSng(f.txtLnow.Text), 3)
                   Assert.Equal(moveType.Dnow, CSng(f.txtDnow.Text), 3)
               End Sub)
    End Sub

    <Fact>
    Public Sub SingleStepRunsOneBlockForEachPress()
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   ' The three rapid blocks end at Z5, Z0 and Z-5, so each wait between blocks has
                   ' its own Lnow to record.
                   Dim prg As frmPrg = TypeProgram("G00 X90 Z5" & vbLf & "G00 X80 Z0" & vbLf & "G00 X70 Z-5" & vbLf & "M30", f._Option1_2)
                   Dim seen As New List(Of Single)
                   ' stepper starts as Nothing so the lambda can name itself and queue itself
                   ' again with UI.Later; ticks counts its calls.
                   Dim stepper As Action = Nothing, ticks As Integer = 0
                   ' A press is made only while the run waits between blocks; a run still going
                   ' after 30 s is stopped with 急停.
                   stepper = Sub()
                                 ticks += 1
                                 ' Lnow = Lnext marks the move as finished; the position is
                                 ' recorded and Command4 pressed to release the next block.
                                 If prg.Waiting AndAlso moveType.Lnow = moveType.Lnext Then
                                     seen.Add(moveType.Lnow)
                                     f.Command4.PerformClick()
                                 End If
                                 ' After the third record the stepper stops queueing itself; the
                                 ' press just made releases M30 and the run ends.
                                 If seen.Count = 3 Then Exit Sub
                                 ' 600 ticks of the 50 ms timer make the 30 s limit; the two
                                 ' clicks stop the run and release the stop, so the assertions
                                 ' fail instead of the test hanging.
                                 If ticks > 600 Then f.Command3.PerformClick() : f.Command3.PerformClick() Else UI.Later(stepper)
                             End Sub
                   ' The stepper must be queued before the first press, because Command4's click
                   ' returns only when the run has ended and queued steps run while it pumps
                   ' messages.
                   UI.Later(stepper)
                   f.Command4.PerformClick()
                   Assert.Equal(New Single() {5, 0, -5}, seen.ToArray())
                   Assert.Contains("程序运行结束！", f.TextBox2.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub PauseHoldsTheRunAndContinueResumesIt()
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   ' G01 Z-150 at F10 is slow enough that the queued clicks land while the tool is
                   ' still moving.
                   TypeProgram("G00 X70 Z2" & vbLf & "G01 Z-150 F10" & vbLf & "G00 X90 Z20" & vbLf & "M30", f._Option1_3)
                   Dim held As New List(Of String)
                   ' One step per tick: pause, read Lnow on two ticks 50 ms apart, read the
                   ' button's caption, then click again to go on.
                   UI.Later(Sub() f.Command6.PerformClick(),
                            Sub() held.Add(f.txtLnow.Text),
                            Sub() held.Add(f.txtLnow.Text),
                            Sub() held.Add(f.Command6.Text),
                            Sub() f.Command6.PerformClick())
                   f.Command4.PerformClick()
                   ' Equal readings on two ticks show the tool stood still while paused.
                   Assert.Equal(held(0), held(1))
                   Assert.Equal("继续", held(2))
                   Assert.Equal("暂停", f.Command6.Text)
                   Assert.Contains("程序运行结束！", f.TextBox2.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub EmergencyStopEndsTheRunAndReleaseClosesTheProgram()
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   Dim prg As frmPrg = TypeProgram("G00 X70 Z2" & vbLf & "G01 Z-150 F10" & vbLf & "G00 X90 Z20" & vbLf & "M30", f._Option1_3)
                   UI.Later(Sub() f.Command3.PerformClick())
                   f.Command4.PerformClick()
                   Assert.Contains("程序紧急停止！", f.TextBox2.Text)
                   ' Lnow above -150 shows the slow cut was stopped before its end point.
                   Assert.True(moveType.Lnow > -150)
                   Assert.Equal("恢复", f.Command3.Text)
                   ' Clicking 恢复 restores the caption and disposes the program window returned by
                   ' TypeProgram.
                   f.Command3.PerformClick()
                   Assert.Equal("急停", f.Command3.Text)
                   Assert.True(prg.IsDisposed)
               End Sub)
    End Sub

    <Fact>
    Public Sub ResetDuringAPauseStopsTheRunAndEndsThePause()
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   TypeProgram("G00 X70 Z2" & vbLf & "G01 Z-150 F10" & vbLf & "G00 X90 Z20" & vbLf & "M30", f._Option1_3)
                   ' Button1 is clicked one tick after the pause, so the reset arrives while the
                   ' run is held.
                   UI.Later(Sub() f.Command6.PerformClick(), Sub() f.Button1.PerformClick())
                   f.Command4.PerformClick()
                   Assert.Contains("系统复位！", f.TextBox2.Text)
                   ' Lnow not 20 shows the last move, G00 X90 Z20, never ran.
                   Assert.NotEqual(20.0F, moveType.Lnow)
                   Assert.Equal("暂停", f.Command6.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub ClearDrawingEmptiesThePictureAndRightClickShowsTheCursorsXZ()
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   ' Cleared so that Last() below is the box raised by this click.
                   UI.Messages.Clear()
                   ' The blank's right end face on the spindle axis is X0 Z0.
                   raise(f.PictureBox1, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, CInt(frmMain.offL * frmMain.per), CInt(frmMain.offHD * frmMain.per), 0))
                   ' Splitting at the full-width colon and semicolon gives label, X, label, Z, so
                   ' the values sit at indexes 1 and 3.
                   Dim xz() As String = UI.Messages.Last().Split("："c, "；"c)
                   ' Precision 0 rounds to whole units, allowing for the click position having
                   ' been rounded to a pixel by CInt.
                   Assert.Equal(0, CSng(xz(1)), 0)
                   Assert.Equal(0, CSng(xz(3)), 0)
                   f.m13.PerformClick()
                   Assert.Null(f.PictureBox1.Image)
               End Sub)
    End Sub

    <Fact>
    Public Sub EditorRefusesAnInvalidCodeSavesOpensEditsAndDeletes()
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   UI.Messages.Clear()
                   ' G05 is refused with a box starting 无效G指令：G05, and nothing is saved.
                   Dim prg As frmPrg = TypeProgram("G00 X90 Z5" & vbLf & "G05 X10" & vbLf & "M30", f._Option1_3)
                   Assert.NotEmpty(UI.Messages.Where(Function(m) m.StartsWith("无效G指令：G05")))
                   Assert.False(IO.File.Exists(prg.prgFileName))
                   ' The text box holds vbLf line ends; the file gets vbCrLf between lines and
                   ' none after M30.
                   prg.TextBox1.Text = "G00 X90 Z5" & vbLf & "G01 X80 Z-10 F100" & vbLf & "M30"
                   prg.Button2.PerformClick()
                   Dim saved As String = IO.File.ReadAllText(prg.prgFileName)
                   Assert.Equal("G00 X90 Z5" & vbCrLf & "G01 X80 Z-10 F100" & vbCrLf & "M30", saved)
                   ' 选择或编辑已有文件: the file is read back with the same encoding choice.
                   f.mf2.PerformClick()
                   Dim opened As frmPrg = f.frmPrg1
                   opened.OpenFileDialog1.FileName = prg.prgFileName
                   ' Raising OnFileOk with FileName set acts as the user accepting the dialog,
                   ' without showing it.
                   raise(opened.OpenFileDialog1, "OnFileOk", New CancelEventArgs())
                   Assert.Equal(saved, opened.TextBox1.Text)
                   Assert.Equal("当前文件:" & IO.Path.GetFileName(prg.prgFileName), opened.Text)
                   ' An opened file stays read-only until Button1 is pressed; Button2 then saves
                   ' the edit and Button4 deletes the file.
                   Assert.True(opened.TextBox1.ReadOnly)
                   opened.Button1.PerformClick()
                   opened.TextBox1.Text &= vbLf & "G00 X100"
                   opened.Button2.PerformClick()
                   Assert.Contains("G00 X100", IO.File.ReadAllText(prg.prgFileName))
                   opened.Button4.PerformClick()
                   Assert.False(IO.File.Exists(prg.prgFileName))
                   Assert.Equal("", opened.TextBox1.Text)
               End Sub)
    End Sub

    ''' <summary>
    ''' Saving puts spaces around a comparison word or sign typed without them, e.g. "#1 LE2"
    ''' becomes "#1 LE 2" and "(r1&lt;=3)" becomes "(r1 &lt;= 3)", while comments, labels and the
    ''' system 3 row are kept apart from vbCrLf line ends.
    ''' </summary>
    <Theory>
    <InlineData(2, "#1=0|N10 WHILE #1 LE2|#1=#1+1|ENDW", "#1=0|N10 WHILE #1 LE 2|#1=#1+1|ENDW")>
    <InlineData(4, "#1=0|WHILE [#1LT3] DO1|#1=#1+1|END1", "#1=0|WHILE [#1 LT 3] DO1|#1=#1+1|END1")>
    <InlineData(8, "r1=0|N10 r1=r1+1|(ROUGH CUT)|if (r1<=3) then P10", "r1=0|N10 r1=r1+1|(ROUGH CUT)|if (r1 <= 3) then P10")>
    <InlineData(3, "GOTOF MIF1|R4=1|MIF1: R5=2", "GOTOF MIF1|R4=1|MIF1: R5=2")>
    Public Sub EditorSavesConditionsCommentsAndLabelsAsTheSystemReadsThem(ByVal nc As Integer, ByVal typed As String, ByVal saved As String)
        UI.Run(Sub()
                   Prepare(nc)
                   Dim prg As frmPrg = TypeProgram(typed.Replace("|", vbLf), UI.Main()._Option1_3)
                   Assert.Equal(saved.Replace("|", vbCrLf), IO.File.ReadAllText(prg.prgFileName))
               End Sub)
    End Sub

    ''' <summary>
    ''' 2000 lines of 16 characters with their line feeds, plus M30, make 34003 characters, more
    ''' than 32767.
    ''' </summary>
    <Fact>
    Public Sub EditorSavesAProgramOfMoreThan32767Characters()
        UI.Run(Sub()
                   Prepare(0)
                   Dim text As String = String.Join(vbLf, Enumerable.Repeat("G01 X50 Z-1 F100", 2000)) & vbLf & "M30"
                   Dim prg As frmPrg = TypeProgram(text, UI.Main()._Option1_3)
                   Assert.Equal(text.Replace(vbLf, vbCrLf), IO.File.ReadAllText(prg.prgFileName))
               End Sub)
    End Sub

    ''' <summary>
    ''' OnBlackBlank lets a pixel that is not black mark material the demo cut away.
    ''' </summary>
    <Fact>
    Public Sub SiemensRoundingDemoRoundsTheShoulderWhereTheOtherSystemsDo()
        UI.Run(Sub()
                   Prepare(3)
                   Dim f As frmMain = UI.Main()
                   OnBlackBlank(Sub()
                                    RunDemo("G02/G03倒园演示")
                                    Assert.Contains("程序运行结束！", f.TextBox2.Text)
                                    ' The R10 corner joins X30 to the shoulder at Z-80, so X40 at Z-75 is cut.
                                    Assert.NotEqual(Color.Black.ToArgb(), frmMain.bm.GetPixel(CInt((frmMain.offL - 75) * frmMain.per), CInt((frmMain.offHD - 20) * frmMain.per)).ToArgb())
                                End Sub)
               End Sub)
    End Sub

    ''' <summary>
    ''' Each demo must end with the end message and the tool at X90 Z50, compared to two decimals.
    ''' </summary>
    <Theory>
    <InlineData("G01演示")>
    <InlineData("G01园锥演示")>
    <InlineData("G01倒角演示")>
    <InlineData("G02演示")>
    <InlineData("G03演示")>
    <InlineData("G02/G03倒园演示")>
    <InlineData("单一固定循环演示")>
    Public Sub DemoProgramRunsOverTheBlank(ByVal demo As String)
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   RunDemo(demo)
                   Assert.Contains("程序运行结束！", f.TextBox2.Text)
                   Assert.Equal(90.0F, CSng(f.txtDnow.Text), 2)
                   Assert.Equal(50.0F, CSng(f.txtLnow.Text), 2)
               End Sub)
    End Sub
End Class
