''' <summary>
''' Runs NC programs for several system numbers and checks what they leave behind: the end message,
''' the X and Z readings, the shared variable array MdlVar.hzV, other shared fields, and pixels of
''' the drawing bitmap frmMain.bm. assertEnd and black are the common checks, and black maps a Z
''' position and a diameter to a bitmap pixel, so a test that cuts inside OnBlackBlank can tell cut
''' from uncut material. Subprograms are handed to RunProgram as name and text pairs after the main
''' program, and results are read once Command4 or RunProgram returns. Shared fields an assertion
''' relies on are cleared before the run, because all tests use one set of forms on one thread.
''' </summary>
Public Class ProgramTests
    ''' <summary>
    ''' Reads the main window: TextBox2 must hold the end message and both readings must match d and
    ''' l rounded to two decimals.
    ''' </summary>
    Private Shared Sub assertEnd(ByVal d As Single, ByVal l As Single)
        Dim f As frmMain = UI.Main()
        Assert.Contains("程序运行结束！", f.TextBox2.Text)
        Assert.Equal(d, CSng(f.txtDnow.Text), 2)
        Assert.Equal(l, CSng(f.txtLnow.Text), 2)
    End Sub

    ''' <summary>
    ''' Black where the blank is left at Z and diameter X.
    ''' </summary>
    Private Shared Function black(ByVal z As Single, ByVal x As Single) As Boolean
        ' Z is added to offL and half the diameter taken from offHD before scaling by per, e.g.
        ' black(-47, 74) reads pixel ((offL - 47) * per, (offHD - 37) * per). ARGB values are
        ' compared because a Color from GetPixel does not equal the named Color.Black.
        Return frmMain.bm.GetPixel(CInt((frmMain.offL + z) * frmMain.per), CInt((frmMain.offHD - x / 2) * frmMain.per)).ToArgb() = Color.Black.ToArgb()
    End Function

    <Theory>
    <InlineData(0)>
    <InlineData(6)>
    Public Sub Gsk980ProgramRunsMovesCycleSubprogramAndVariable(ByVal nc As Integer)
        UI.Run(Sub()
                   ' These are cleared so values left by earlier tests cannot satisfy the
                   ' assertions below.
                   MdlVar.hzV(1) = 0 : MdlVar.hzV(2) = 0
                   myCal_2010.vMark = Nothing
                   ' G65 operands of one or two digits, negated or not, and formulas with a
                   ' negated negative variable and a sign after "[".
                   Dim prg As frmPrg = RunProgram(nc, "G00 X90 Z5" & vbLf & "M03 S500" & vbLf & "#1=40" & vbLf & "G01 X#1 Z0 F100" & vbLf &
                              "G01 Z-20" & vbLf & "G02 X50 Z-25 R5" & vbLf & "G03 X60 Z-30 R5" & vbLf &
                              "G00 X90 Z2" & vbLf & "G90 X70 Z-40 F100" & vbLf & "#6=3" & vbLf & "G65 H01 P#7 Q-#6" & vbLf &
                              "G65 H03 P#8 Q#6 R-#6" & vbLf & "#10=-2" & vbLf & "#11=3*-#10" & vbLf & "#13=[-3+1]*2" & vbLf &
                              "M98 P0001" & vbLf & "G00 X100 Z50" & vbLf & "M30",
                              "O0001", "G00 X95 Z10" & vbLf & "G00 X86 Z2" & vbLf & "G71 U2 R1" & vbLf & "G71 P30 Q40 U0.5 W0.1 F100" & vbLf &
                              "N30 G00 X60" & vbLf & "G01 Z-10" & vbLf & "N40 X86" & vbLf & "G00 X95 Z10" & vbLf & "#2=7" & vbLf & "M99",
                              "O0002", "G00 X90 Z-45" & vbLf & "G75 R0.5" & vbLf & "G75 X70 Z-50 P1500 Q2000 F80" & vbLf & "G00 X95" & vbLf & "M99")
                   assertEnd(100, 50)
                   ' #1=40 is kept in hzV(1), and #2=7 reaches hzV(2) only through the subprogram
                   ' O0001.
                   Assert.Equal(40.0F, MdlVar.hzV(1))
                   Assert.Equal(7.0F, MdlVar.hzV(2))
                   ' With #6 = 3, G65 H01 P#7 Q-#6 gives #7 = -3, and H03 gives #8 = Q - R = 3 -
                   ' (-3) = 6.
                   Assert.Equal(-3.0F, MdlVar.hzV(7))
                   Assert.Equal(6.0F, MdlVar.hzV(8))
                   ' #11 = 3 * -(-2) = 6 and #13 = (-3 + 1) * 2 = -4.
                   Assert.Equal(6.0F, MdlVar.hzV(11))
                   Assert.Equal(-4.0F, MdlVar.hzV(13))
                   ' A grooving cycle in a subprogram cuts its groove, from Z-45 to Z-50 down to X70, and
                   ' the subprogram goes on after the cycle's second block.
                   OnBlackBlank(Sub()
                                    ' The groove program is saved as groove.cnc in prg's folder,
                                    ' and its M98 P0002 calls the O0002 text given to RunProgram
                                    ' above.
                                    TypeProgram("G00 X90 Z5" & vbLf & "M98 P0002" & vbLf & "G00 X100 Z50" & vbLf & "M30", UI.Main()._Option1_3,
                                                IO.Path.Combine(IO.Path.GetDirectoryName(prg.prgFileName), "groove.cnc"))
                                    UI.Main().Command4.PerformClick()
                                    assertEnd(100, 50)
                                    ' Z-47 lies inside the groove from Z-45 to Z-50 and diameter
                                    ' 74 is above its floor X70, so it is cut; Z-52 lies past the
                                    ' groove and stays black.
                                    Assert.False(black(-47, 74))
                                    Assert.True(black(-52, 74))
                                End Sub)
               End Sub)
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(4)>
    Public Sub PatternRepeatingCycleEndsAndG70FinishesItsContour(ByVal nc As Integer)
        ' The cycle text ends with a line feed so the following blocks can be appended to it
        ' directly.
        Dim cycle As String = "G00 X86 Z2" & vbLf & "G73 U3 W0 R3" & vbLf & "G73 P10 Q20 U4 W0 F100" & vbLf &
            "N10 G00 X80" & vbLf & "G01 Z-30" & vbLf & "N20 X86" & vbLf
        ' The blank (black) at Z-15, 1 mm outside the contour X80: within the 2 mm that the roughing leaves.
        Dim material As Func(Of Boolean) = Function() frmMain.bm.GetPixel(CInt((frmMain.offL - 15) * frmMain.per), CInt((frmMain.offHD - 41) * frmMain.per)).ToArgb() = Color.Black.ToArgb()
        UI.Run(Sub()
                   Prepare(nc)
                   Dim f As frmMain = UI.Main()
                   ' 正常速度 draws the cuts in the picture.
                   Forms.frmLathe.RadioButton1.Checked = True
                   ' Finally puts the speed option back to RadioButton3 even when an assertion
                   ' fails, since frmLathe is shared with later tests.
                   Try
                       ' Blocks after the cycle run once each, and the roughing is not started again.
                       TypeProgram(cycle & "G00 X100 Z50" & vbLf & "G00 X100 Z40" & vbLf & "M30", f._Option1_3)
                       f.Command4.PerformClick()
                       assertEnd(100, 40)
                       Assert.True(material())
                       TypeProgram(cycle & "G70 P10 Q20" & vbLf & "G00 X100 Z40" & vbLf & "M30", f._Option1_3)
                       f.Command4.PerformClick()
                       assertEnd(100, 40)
                       ' Only the run with G70 P10 Q20 finishes along X80 and removes the material
                       ' that roughing alone left.
                       Assert.False(material())
                   Finally
                       Forms.frmLathe.RadioButton3.Checked = True
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' U10 is on the diameter, 5 mm radially, and W4 shifts the roughing limit 4 mm toward plus Z.
    ''' </summary>
    <Fact>
    Public Sub RoughingLeavesTheFinishingAllowancesAroundTheContour()
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   OnBlackBlank(Sub()
                                    TypeProgram("G00 X86 Z2" & vbLf & "G71 U2.5 R1" & vbLf & "G71 P10 Q20 U10 W4 F100" & vbLf & "N10 G00 X40" & vbLf & "G01 Z-10" & vbLf &
                                                "X60 Z-30" & vbLf & "N20 Z-50" & vbLf & "G00 X100 Z40" & vbLf & "M30", f._Option1_3)
                                    f.Command4.PerformClick()
                                    Assert.Contains("程序运行结束！", f.TextBox2.Text)
                                    ' W4 is left beyond the contour's end at Z-50.
                                    Assert.False(black(-44, 74))
                                    Assert.True(black(-48, 74))
                                    ' The last pass, at X50, stops where the contour plus U10 and W4 begins.
                                    Assert.True(black(-11, 52))
                                End Sub)
               End Sub)
    End Sub
End Class

Public Class MoreProgramTests
    <Fact>
    Public Sub FanucProgramRunsWhileLoopAndCyclesInASubprogram()
        UI.Run(Sub()
                   ' WHILE [#1 LT 3] repeats #1=#1+1 until #1 is 3; the subprogram text starts
                   ' with its own O0034 line and runs a G75 groove and a G76 thread before the
                   ' final G00 X70 Z-10 sets the Z reading.
                   RunProgram(4, "G00 X90 Z5" & vbLf & "M03 S500" & vbLf & "#1=0" & vbLf & "WHILE [#1 LT 3] DO1" & vbLf & "#1=#1+1" & vbLf & "END1" & vbLf &
                              "M98 P0034" & vbLf & "G00 X70 Z-10" & vbLf & "M30",
                              "O0034", "O0034" & vbLf & "G00 X90 Z-45" & vbLf & "G75 R0.5" & vbLf & "G75 X70 Z-50 P1500 Q2000 F80" & vbLf &
                              "G00 X90 Z-55" & vbLf & "G76 P010060 Q100 R0.05" & vbLf & "G76 X82 Z-70 P1200 Q400 F2" & vbLf & "G00 X95" & vbLf & "M99")
                   Assert.Contains("程序运行结束！", UI.Main().TextBox2.Text)
                   Assert.Equal(3.0F, MdlVar.hzV(1))
                   Assert.Equal(-10.0F, CSng(UI.Main().txtLnow.Text), 2)
               End Sub)
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(4)>
    Public Sub RoughingAndFinishRunOnceAndAStopReachesTheInterpreter(ByVal nc As Integer)
        UI.Run(Sub()
                   ' Systems 0 and 4 rough with G71 and finish with G70 over N10 to N20, and must
                   ' end at X100 Z40.
                   Dim prg As frmPrg = RunProgram(nc, "G00 X86 Z2" & vbLf & "G71 U2 R1" & vbLf & "G71 P10 Q20 U0.5 W0.1 F100" & vbLf &
                              "N10 G00 X40" & vbLf & "G01 Z-30" & vbLf & "X60 Z-50" & vbLf & "N20 X86" & vbLf &
                              "G00 X90 Z10" & vbLf & "G70 P10 Q20" & vbLf & "G00 X100 Z40" & vbLf & "M30")
                   Assert.Contains("程序运行结束！", UI.Main().TextBox2.Text)
                   Assert.Equal(100.0F, CSng(UI.Main().txtDnow.Text), 2)
                   Assert.Equal(40.0F, CSng(UI.Main().txtLnow.Text), 2)
                   ' The cycles' stop check clears the cycle state on the running interpreter.
                   Line_GSK980New.G7X = 71
                   MdlVar.Esp = True
                   ClsG71_980TDb.doEsp()
                   MdlVar.Esp = False
                   Assert.Equal(0, Line_GSK980New.G7X)
               End Sub)
    End Sub

    <Fact>
    Public Sub MdiBlockMovesTheToolAndThreadWithoutSpindleOrArcShorterThanItsChordIsRefused()
        UI.Run(Sub()
                   Prepare(0)
                   Dim f As frmMain = UI.Main()
                   ' Option 1 takes blocks from TextBox1, each Command4 press running the text
                   ' typed there.
                   SelectMode(f._Option1_1)
                   f.TextBox1.Text = "G01 X40 Z-10 F100"
                   f.Command4.PerformClick()
                   Assert.Equal(40.0F, CSng(f.txtDnow.Text), 2)
                   Assert.Equal(-10.0F, CSng(f.txtLnow.Text), 2)
                   ' A move of less than 0.05 in X alone, and a spindle speed from a variable (the
                   ' variable mark is the one the program window sets for the system).
                   f.TextBox1.Text = "G01 X40.02"
                   f.Command4.PerformClick()
                   ' A move of 0.02 in X alone must still be made, checked to three decimals.
                   Assert.Equal(40.02F, CSng(f.txtDnow.Text), 3)
                   f.mf1.PerformClick()
                   f.TextBox1.Text = "#9=600"
                   f.Command4.PerformClick()
                   f.TextBox1.Text = "M03 S#9"
                   f.Command4.PerformClick()
                   ' S#9 takes 600 from #9, set by the previous block; 600S is a Short literal.
                   Assert.Equal(600S, lineAll.mS)
                   ' mS is set to 0 so the G32 below meets no spindle speed and is refused with a
                   ' message, leaving Lnow at -10.
                   lineAll.mS = 0
                   f.TextBox1.Text = "G32 X40 Z-30 F2"
                   f.Command4.PerformClick()
                   Assert.Contains("车螺纹必须有适当的主轴转速。", UI.Messages)
                   Assert.Equal(-10.0F, CSng(f.txtLnow.Text), 2)
                   ' A chord of 30 along -Z has no arc of radius 5.
                   f.TextBox1.Text = "G02 X40 Z-40 R5"
                   f.Command4.PerformClick()
                   ' From Z-10 to Z-40 the chord is 30, more than 10, the diameter of a radius-5
                   ' arc, so the block is refused and Lnow stays -10.
                   Assert.Contains("园弧数据错误，请检查！", UI.Messages)
                   Assert.Equal(-10.0F, CSng(f.txtLnow.Text), 2)
               End Sub)
    End Sub

    <Fact>
    Public Sub Gsk928ProgramRunsThreadCycleArcAndRepeatedSubprogramCalls()
        UI.Run(Sub()
                   ' Fm is cleared so the 2 asserted after the run must come from G33 P2.
                   moveType.Fm = 0
                   UI.Messages.Clear()
                   Dim prg As frmPrg = RunProgram(1, "G00 X90 Z5" & vbLf & "M03 S600" & vbLf & "G00 X50 Z2" & vbLf & "G33 Z-20 P2" & vbLf &
                              "G00 X60 Z2" & vbLf & "G90 X55 Z-10 F100" & vbLf & "G01 X70 Z-10" & vbLf & "G03 X80 Z-15 R5" & vbLf &
                              "G00 X80 Z0" & vbLf & "M98 P100 L2" & vbLf & "M98 P100 L2" & vbLf & "M98 P100" & vbLf & "G00 X90" & vbLf & "M02" & vbLf &
                              "N100 G01 W-1 F100" & vbLf & "M99")
                   Assert.Contains("程序运行结束！", UI.Main().TextBox2.Text)
                   Assert.Equal(90.0F, CSng(UI.Main().txtDnow.Text), 2)
                   ' N100 G01 W-1 moves Z by -1 per call; M98 P100 L2 twice and M98 P100 once call
                   ' it 5 times from Z0, ending at Z-5.
                   Assert.Equal(-5.0F, CSng(UI.Main().txtLnow.Text), 2)
                   ' The only box is the one reporting the save, so the run raised no other
                   ' message.
                   Assert.Equal(New String() {"程序已保存在" & prg.prgFileName}, UI.Messages.ToArray())
                   Assert.Equal(2.0F, moveType.Fm)
               End Sub)
    End Sub

    <Fact>
    Public Sub SiemensRoughingCycleWithoutItsContourFileIsLeftOutAndTheRunEnds()
        UI.Run(Sub()
                   ' _CNAME names a contour file that does not exist, so LCYC95 is left out and
                   ' the run still reaches G0 X90 Z20.
                   RunProgram(3, "G0 X90 Z5" & vbLf & "_CNAME=""NONE""" & vbLf & "R105=1 R106=0.5 R108=2 R109=0 R110=1 R111=0.2" & vbLf &
                              "LCYC95" & vbLf & "G0 X90 Z20" & vbLf & "M2")
                   Assert.Contains("程序运行结束！", UI.Main().TextBox2.Text)
                   Assert.Equal(20.0F, CSng(UI.Main().txtLnow.Text), 2)
               End Sub)
    End Sub

    <Fact>
    Public Sub HncProgramRunsTwoWhileLoopsCyclesAndThread()
        UI.Run(Sub()
                   UI.Messages.Clear()
                   ' hzV(3) is cleared so 5 can only come from the IF branch of this run.
                   MdlVar.hzV(3) = 0
                   ' An IF with no ELSE, looked up past a line that is only a block number.
                   RunProgram(2, "G00 X90 Z5" & vbLf & "M03 S600" & vbLf & "#1=0" & vbLf & "WHILE #1 LT 2" & vbLf & "#1=#1+1" & vbLf & "ENDW" & vbLf &
                              "#2=0" & vbLf & "WHILE #2 LT 3" & vbLf & "#2=#2+1" & vbLf & "ENDW" & vbLf &
                              "IF #1 EQ 2" & vbLf & "#3=5" & vbLf & "ENDIF" & vbLf & "N90" & vbLf &
                              "G80 X80 Z-20 F100" & vbLf & "G00 X86 Z2" & vbLf & "G71 U1.5 R0.5 P10 Q20 X0.4 Z0.1 F100" & vbLf &
                              "N10 G00 X40" & vbLf & "G01 Z-30" & vbLf & "N20 X86" & vbLf & "G00 X50 Z5" & vbLf &
                              "G76 C2 X36 Z-20 K1.3 U0.1 V0.1 Q0.9 F2" & vbLf & "G00 X70 Z-5" & vbLf & "M30")
                   ' M03 S600 comes before the G76 thread, so the spindle-speed box must not
                   ' appear.
                   Assert.DoesNotContain("车螺纹必须有适当的主轴转速。", UI.Messages)
                   Assert.Contains("程序运行结束！", UI.Main().TextBox2.Text)
                   ' The loops stop at #1 = 2 and #2 = 3, and IF #1 EQ 2 is then true, setting #3.
                   Assert.Equal(2.0F, MdlVar.hzV(1))
                   Assert.Equal(3.0F, MdlVar.hzV(2))
                   Assert.Equal(5.0F, MdlVar.hzV(3))
               End Sub)
    End Sub

    <Fact>
    Public Sub SiemensProgramRunsParameterLinesLoopAndSingleAxisBlocks()
        UI.Run(Sub()
                   UI.Messages.Clear()
                   ' A label alone and an address word with a formula alone are no subprogram
                   ' calls; a G158 given twice and then cancelled leaves the Z reading as it was.
                   Dim prg As frmPrg = RunProgram(3, "G0 X90 Z5" & vbLf & "R1=40" & vbLf & "R2=0" & vbLf & "MA1: R2=R2+1" & vbLf & "IF R2 < 3 GOTOB MA1" & vbLf &
                              "MA2:" & vbLf &
                              "M3 S500" & vbLf & "_CNAME=""KONT""" & vbLf & "R105=1 R106=0.5 R108=2 R109=0 R110=1 R111=0.2" & vbLf & "LCYC95" & vbLf &
                              "G1 X=R1 Z0 F100" & vbLf & "Z-30" & vbLf & "G3 X60 Z-40 CR=10" & vbLf & "G0 X90 Z20" & vbLf &
                              "G158 Z10" & vbLf & "G158 Z10" & vbLf & "G158" & vbLf & "N90 X=2*(R1+5)" & vbLf & "M2",
                              "KONT.SPF", "G1 X40 Z0" & vbLf & "Z-30" & vbLf & "X86")
                   Assert.Contains("程序运行结束！", UI.Main().TextBox2.Text)
                   ' Only the save message appears, so neither the label lines nor the G158 blocks
                   ' raised an error.
                   Assert.Equal(New String() {"程序已保存在" & prg.prgFileName}, UI.Messages.ToArray())
                   Assert.Equal(40.0F, MdlVar.hzV(1))
                   Assert.Equal(3.0F, MdlVar.hzV(2))
                   Assert.Equal(90.0F, CSng(UI.Main().txtDnow.Text), 2)
                   Assert.Equal(20.0F, CSng(UI.Main().txtLnow.Text), 2)
               End Sub)
    End Sub
End Class

Public Class Gsk928TEaProgramTests
    <Fact>
    Public Sub VariableLoopAroundCycleArcAndThreadRuns()
        UI.Run(Sub()
                   moveType.Fm = 0
                   ' if (r1 < 3) then P10 jumps back to N10 until r1 is 3, G33 P2 sets Fm to 2
                   ' after it was cleared above, and G00 X90 Z30 sets the final Z.
                   RunProgram(8, "G00 X90 Z5" & vbLf & "M03 S600" & vbLf & "r1=0" & vbLf & "N10 r1=r1+1" & vbLf & "G90 X80 Z-10 F100" & vbLf &
                              "if (r1 < 3) then P10" & vbLf & "G01 X70 Z-10" & vbLf & "G02 X80 Z-15 R5" & vbLf & "G00 X50 Z2" & vbLf & "G33 Z-20 P2" & vbLf &
                              "G00 X90 Z30" & vbLf & "M02")
                   Assert.Contains("程序运行结束！", UI.Main().TextBox2.Text)
                   Assert.Equal(3.0F, MdlVar.hzV(1))
                   Assert.Equal(2.0F, moveType.Fm)
                   Assert.Equal(30.0F, CSng(UI.Main().txtLnow.Text), 2)
               End Sub)
    End Sub
End Class
