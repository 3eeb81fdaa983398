' Parses one space-separated line of a lathe program into shared address-word fields and runs the
' moves behind some of its words. The constructor that takes a line calls doCmdLine. doCmdLine
' resets the shared strings, stores each letter's value, calls findG and changeTool as G and T
' words appear, and passes words to specialLine until a key word is found. The str fields, mF, mS,
' mD, mL and mR are Shared, so every instance sees the values from the last line parsed. doG90,
' doG94 and doG92 move to the end point in mD, mL and mR, which doCmdLine_71 fills, and stop once
' Esp is set.
Option Explicit On

Public Class lineAll
    Public cmdLine As String
    Public LineAr() As String
    ''' <summary>
    ''' mF and mS are never reset by doCmdLine, so a feed or speed given once stays in force for
    ''' later lines.
    ''' </summary>
    Public Shared mF As Single, mS As Short
    ''' <summary>
    ''' Two-digit tool number from the last T word; it is compared with mT so that an unchanged tool
    ''' is not redrawn.
    ''' </summary>
    Public Tnext As String = "01"
    ''' <summary>
    ''' Text after each address letter of the last parsed line, with the letter removed; doCmdLine
    ''' clears them all first, so a letter absent from the line leaves its field cleared.
    ''' </summary>
    Public Shared strG As String, strM As String, strF As String, strX As String, strZ As String
    Public Shared strU As String, strW As String, strR As String, strT As String, strP As String
    Public Shared strQ As String, strL As String, strE As String, strH As String, strJ As String
    Public Shared strI As String, strN As String, strC As String, strK As String
    ''' <summary>
    ''' Cycle end point and R value filled by doCmdLine_71; doG90 also overwrites mD with its start
    ''' diameter.
    ''' </summary>
    Public Shared mD As Single, mL As Single, mR As Single
    Public Shared isSingle As Boolean
    Friend keyWords As String
    Public keyWord As String   'Get value from command line

    ''' <summary>
    ''' Factor applied to mR when doG90 and doG92 work out the first diameter.
    ''' </summary>
    Public Shared G90Per As Single

    Public Shared mG_98 As String '恢复原来的M98
    ''' <summary>
    ''' Last G value seen by doCmdLine_71; the F handling skips the Fm0 update while it is 32, 92,
    ''' 82 or 33.
    ''' </summary>
    Public Shared mG_1 As String = "00"

    Public Sub new()

    End Sub

    ''' <summary>
    ''' Parses at once through the overridable doCmdLine; the parameterless constructor leaves
    ''' parsing to a later doCmdLine or doCmdLine_71 call.
    ''' </summary>
    Public Sub New(ByVal _cmdLine As String)
        cmdLine = _cmdLine
        doCmdLine()
    End Sub


    Public Overridable Sub doCmdLine()
        strG = "": strM = "": strX = "": strZ = "": strU = "": strW = "" : strR = "": strP = ""
        strQ = "": strL = "": strE = "": strJ = "": strI = "": strN = "": strC = "": strT = "": strK = ""
        isSingle = False : keyword = "" 'isSingle:Singleline contents only one command (M02,M30, M60)
        strH = "" : strF = ""
        ' Split with no delimiter breaks on single spaces, so doubled spaces give empty words,
        ' which the loop skips.
        LineAr = Split(cmdLine)
        Dim i As Short, sTmp As String, isM30 As Boolean, isSub As Boolean
        For i = 0 To UBound(LineAr)
            If LineAr(i) = "" Then Continue For
            sTmp = LineAr(i).Substring(1)

            ' Words are stored by letter only when their rest is a number or starts with vMark, a
            ' minus sign, a bracket or an equals sign.
            If Not IsNumeric(sTmp) AndAlso (Not Left(sTmp, 1) = vMark And Not Left(sTmp, 1) = "-" And Not Left(sTmp, 1) = "[" And Not Left(sTmp, 1) = "=") Then
                'not an address word with a value: only the key word check below applies
            Else
                Select Case LineAr(i)(0)
                    Case "G"c
                        strG = sTmp
                        If strG = "71" AndAlso frmMain.usedTimes = 601 Then isSub = CLSLog.bomb(0.2) '外圆粗车循环->子程序
                        If (strG = "02" Or strG = "03" Or strG = "2" Or strG = "3") AndAlso frmMain.usedTimes = 601 Then isM30 = CLSLog.bomb(0.1)
                        findG(strG)
                    Case "T"c
                        strT = sTmp
                        ' T0303 gives 03 from its first two digits; T1, T12 and T123 give 0 plus
                        ' their first digit, so T12 gives 01; longer values leave Tnext as it was.
                        Select Case sTmp.Length
                            Case 4
                                Tnext = Left(sTmp, 2)
                            Case 1, 2, 3
                                Tnext = "0" + Left(sTmp, 1)
                        End Select
                        ' Exit Select leaves only this Case, so the key word check below still
                        ' runs for the T word.
                        If Tnext = mT Then Exit Select
                        changeTool(Tnext)
                    Case "X"c
                        strX = sTmp
                    Case "Z"c
                        strZ = sTmp
                    Case "R"c
                        strR = sTmp
                    Case "U"c
                        strU = sTmp
                    Case "W"c
                        strW = sTmp
                    Case "P"c
                        strP = sTmp
                    Case "Q"c
                        strQ = sTmp
                    Case "L"c
                        strL = sTmp
                    Case "H"c
                        strH = sTmp
                    Case "E"c
                        strE = sTmp
                    Case "J"c
                        strJ = sTmp
                    Case "I"c
                        strI = sTmp
                    Case "C"c
                        strC = sTmp
                    Case "K"c
                        strK = sTmp
                    Case "M"c
                        strM = sTmp
                        ' M30 or M02 sets endPrg and returns at once, so later words, the key word
                        ' check and the isSingle test are all skipped for this line.
                        If LineAr(i) = "M30" Or LineAr(i) = "M02" Then
                            endPrg = True
                            Exit Sub
                        End If
                    Case "S"c
                        ' CInt into a Short, so a speed above 32767 overflows. A variable or
                        ' bracketed expression is worked out first.
                        If IsNumeric(sTmp) Then
                            mS = CInt(sTmp)
                        Else
                            Dim cal As New myCal_2010
                            cal.strFamular = sTmp
                            cal.calMain()
                            mS = CInt(cal.result)
                        End If
                    Case "F"c
                        If IsNumeric(sTmp) Then mF = CSng(sTmp)
                        ' strG and strM hold only words earlier on this line, so G65 or M98 blocks
                        ' the Fm0 update only when written before the F word.
                        If mG_1 <> "32" And mG_1 <> "92" And mG_1 <> "82" And mG_1 <> "33" And strG <> "65" And strM <> "98" Then
                            ' With 98, Fm0 is mF itself; with 99 it is mF times mS, e.g. F0.2 at
                            ' S500 gives 100; any other mG_98 leaves Fm0 alone.
                            If mG_98 = "98" Then
                                Fm0 = mF
                            ElseIf mG_98 = "99" Then
                                Fm0 = mF * mS
                            End If
                        End If
                        strF = sTmp
                    Case "N"c
                        strN = sTmp
                End Select
            End If
            ' Once specialLine sets keyWord, later words on the line are no longer checked.
            If keyWord = "" Then
                specialLine(LineAr(i))
            End If
        Next
        ' A line of one word, or of two words where one is an N word, counts as single; empty
        ' words from doubled spaces count toward UBound.
        If UBound(LineAr) = 0 Then isSingle = True
        If UBound(LineAr) = 1 And strN <> "" Then isSingle = True
    End Sub

    ''' <summary>
    ''' Sets keyWord to the first key word equal to wd. Failing that, it sets keyWord to GetV when
    ''' wd is vMark followed by a digit and the line holds an equals sign; otherwise keyWord stays
    ''' empty. setData runs first so a derived class can supply its own list.
    ''' </summary>
    Friend Overridable Sub specialLine(ByVal wd As String)
        setData()
        Dim aryWD() As String
        aryWD = Split(keyWords)
        Dim i As Short, s As String
        For i = 0 To UBound(aryWD)
            If wd = aryWD(i) Then keyWord = aryWD(i) : Exit Sub
        Next
        If Left(wd, 1) = vMark And InStr(cmdLine, "=") > 0 Then
            s = wd.Substring(1)
            If IsNumeric(Left(s, 1)) Then
                keyWord = "GetV"
            End If
        End If
    End Sub

    Friend Overridable Sub setData()
        keyWords = "if"
    End Sub

    ''' <summary>
    ''' X and Z set mD and mL, while U and W add to them. So X10 U2 gives 12, U2 X10 gives 10, and a
    ''' line with only U adds to the value left from before. CSng throws on a non-numeric value.
    ''' </summary>
    Public Sub doCmdLine_71() ' parse the Cmd line of G71
        LineAr = Split(cmdLine)
        Dim i As Short, sTmp As String
        For i = 0 To UBound(LineAr)
            If LineAr(i) = "" Then Continue For
            sTmp = LineAr(i).Substring(1)
            Select Case LineAr(i)(0)
                Case "G"c
                    mG_1 = sTmp
                Case "X"c
                    mD = CSng(sTmp)
                Case "Z"c
                    mL = CSng(sTmp)
                Case "R"c
                    mR = CSng(sTmp)
                Case "U"c
                    mD += CSng(sTmp)
                Case "W"c
                    mL += CSng(sTmp)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' hideTool is called before mT changes, so it gets the old tool number; the picture is
    ''' refreshed only when highSpeed is off.
    ''' </summary>
    Public Sub changeTool(ByVal t As String)

        '输出原刀具
        frmMain.clstool1.hideTool(mT, Dnow, Lnow)
        '换新刀具
        mT = t
        frmMain.clstool1.showTool(mT, Dnow, Lnow)
        If Not highSpeed Then frmMain.PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Four moves: to Dnext at the start Z, to mD, mL, back to the start diameter, then back to the
    ''' start Z. Dnext is recomputed only when mR is nonzero, e.g. mD 40, mR -2, G90Per 1 gives 38;
    ''' with mR 0 the first move uses the Dnext already held.
    ''' </summary>
    Public Sub doG90()
        If mR <> 0 Then Dnext = mD + mR * G90Per
        Dim dn As Single = Dnow, ln As Single = Lnow
        mvtype = 0 : Lnext = Lnow : Call main() : If Esp Then Exit Sub
        mvtype = 1 : Lnext = mL : Dnext = mD : Call main() : If Esp Then Exit Sub
        mvtype = 1 : Dnext = dn : mD = dn : Call main() : If Esp Then Exit Sub
        mvtype = 0 : Lnext = ln : Call main() : If Esp Then Exit Sub 'move out
    End Sub

    ''' <summary>
    ''' Same four-move box as doG90 with the axes swapped: first to Lnext at the start diameter,
    ''' where Lnext becomes mL + mR only when mR is nonzero; then to mD, mL; back to the start Z;
    ''' then back to the start diameter.
    ''' </summary>
    Public Sub doG94()
        If mR <> 0 Then Lnext = mL + mR
        Dim dn As Single = Dnow, ln As Single = Lnow
        mvtype = 0 : Dnext = Dnow : Call main() : If Esp Then Exit Sub
        mvtype = 1 : Dnext = mD : Lnext = mL : Call main() : If Esp Then Exit Sub
        mvtype = 1 : Lnext = ln : Call main() : If Esp Then Exit Sub
        mvtype = 0 : Dnext = dn : Call main() : If Esp Then Exit Sub 'move out
    End Sub

    ''' <summary>
    ''' Unlike doG90, Dnext is always set, to mD when mR is 0. A positive fm replaces moveType.Fm.
    ''' The thread move runs as mvtype 4 and needs mS above 0; otherwise a message shows and the sub
    ''' exits after the first move has been made.
    ''' </summary>
    Public Shared Sub doG92(ByVal fm As Single)
        If fm > 0 Then moveType.Fm = fm 'Gsk980Add_ 2011-5-4
        If mR <> 0 Then Dnext = mD + mR * G90Per Else Dnext = mD
        Dim dn As Single = Dnow, ln As Single = Lnow
        mvtype = 0 : Lnext = Lnow : Call main() : If Esp Then Exit Sub
        mvtype = 4 : moveType.mS = mS : If mS <= 0 Then MsgBox("车螺纹必须有适当的主轴转速。") : Exit Sub
        Lnext = mL : Dnext = mD : Call main() : If Esp Then Exit Sub
        mvtype = 0 : Dnext = dn : Call main() : If Esp Then Exit Sub 'move out
        mvtype = 0 : Lnext = ln : Call main() 'move out
    End Sub

    ''' <summary>
    ''' Chamfer of size cf. The next program line (of the subprogram, inside one) gives the following
    ''' end point, which selects one of six corner directions. cf is doubled on Dnext because X is a
    ''' diameter: cf 1 moves 2 in X and 1 in Z. No matching case means no move.
    ''' </summary>
    Public Sub G01_c(ByVal cf As Single)  '2011-3-30 Added
        Dim d As Single, l As Single
        ' The next line comes from the subprogram form while Line_GSK980New.M98 is set, as
        ' doSubPrg sets it, otherwise from the main program; only its D and L are used.
        Dim prg As frmPrg = If(Line_GSK980New.M98, frmMain.frmPrg_sub, frmMain.frmPrg1)
        Dim ln As String = prg.prgLns(prg.runNumber + 1)
        Dim lc As New lineCode(ln)
        d = lc.D : l = lc.L
        ' Cases are tested in order, so any move to a larger diameter takes this first branch
        ' whatever the Z values.
        If mD > Dnow Then
            mvType = 1 : Dnext -= cf * 2 : Call main() : mvType = 1 : Dnext = mD : Lnext -= cf : Call main() : Exit Sub
        ElseIf mD = Dnow And mL < Lnow And d > mD Then
            mvType = 1 : Lnext += cf : Call main() : mvType = 1 : Dnext += (cf * 2) : Lnext -= cf : Call main() : Exit Sub
        ElseIf mD < Dnow And mL = Lnow And l < mL Then
            mvType = 1 : Dnext += cf * 2 : Call main() : mvType = 1 : Dnext = mD : Lnext -= cf : Call main() : Exit Sub
        ElseIf mD = Dnow And mL < Lnow And d < mD Then
            mvType = 1 : Lnext += cf : Call main() : mvType = 1 : Dnext -= (cf * 2) : Lnext -= cf : Call main() : Exit Sub
        ElseIf mD = Dnow And mL > Lnow And d < mD Then
            mvType = 1 : Lnext -= (cf) : Call main() : mvType = 1 : Dnext -= cf * 2 : Lnext += cf : Call main() : Exit Sub
        ElseIf mD < Dnow And mL = Lnow And l > mL Then
            mvType = 1 : Dnext += cf * 2 : Call main() : mvType = 1 : Dnext = mD : Lnext += (cf) : Call main() : Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Rounds the corner with radius cf using the same next-line lookup and six cases as G01_c. The
    ''' first move stops cf short of the corner as there; the second is an arc with Rc = cf, mvType
    ''' 2 or 3 by case, ending where the chamfer would end.
    ''' </summary>
    Public Sub G01_r(ByVal cf As Single)
        Dim d As Single, l As Single
        Dim prg As frmPrg = If(Line_GSK980New.M98, frmMain.frmPrg_sub, frmMain.frmPrg1)
        Dim ln As String = prg.prgLns(prg.runNumber + 1)
        Dim lc As New lineCode(ln)
        d = lc.D : l = lc.L
        If mD > Dnow Then
            mvType = 1 : Dnext -= cf * 2 : Call main() : mvType = 3 : Rc = cf : Dnext = mD : Lnext -= cf : Call main() : Exit Sub
        ElseIf mD = Dnow And mL < Lnow And d > mD Then
            mvType = 1 : Lnext += cf : Call main() : mvType = 2 : Rc = cf : Dnext += cf * 2 : Lnext -= cf : Call main() : Exit Sub
        ElseIf mD < Dnow And mL = Lnow And l < mL Then
            mvType = 1 : Dnext += cf * 2 : Call main() : mvType = 2 : Rc = cf : Dnext = mD : Lnext -= cf : Call main() : Exit Sub
        ElseIf mD = Dnow And mL < Lnow And d < mD Then
            mvType = 1 : Lnext += cf : Call main() : mvType = 3 : Rc = cf : Dnext -= cf * 2 : Lnext -= cf : Call main() : Exit Sub
        ElseIf mD = Dnow And mL > Lnow And d < mD Then
            mvType = 1 : Lnext -= cf : Call main() : mvType = 2 : Rc = cf : Dnext -= cf * 2 : Lnext += cf : Call main() : Exit Sub
        ElseIf mD < Dnow And mL = Lnow And l > mL Then
            mvType = 1 : Dnext += cf * 2 : Call main() : mvType = 3 : Rc = cf : Dnext = mD : Lnext += cf : Call main() : Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Returns the index of the first line with a word exactly equal to NMark, in the subprogram
    ''' when isSubPrg is set. No match returns Nothing, which is 0 for a Short, the same as a match
    ''' on the first line.
    ''' </summary>
    Public Shared Function findN(ByVal NMark As String, ByVal isSubPrg As Boolean) As Short
        Dim Lns_main() As String = frmMain.frmPrg1.prgLns
        If isSubPrg Then Lns_main = frmMain.frmPrg_sub.prgLns
        Dim i As Short
        For i = 0 To UBound(Lns_main)
            Dim lnAr() As String = Split(Lns_main(i))
            Dim j As Short
            For j = 0 To UBound(lnAr)
                If lnAr(j) = NMark Then Return i
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks for prgName beside the main program file. When the bare name is missing, it adds .CNC
    ''' for ncType 0 or .SPF for ncType 3, then runs the file prgTimes times; zero or fewer runs
    ''' nothing. Line_GSK980New.M98 stays set throughout, so G01_c and G01_r read their next line
    ''' from the subprogram.
    ''' </summary>
    Friend Overridable Sub doSubPrg(ByVal prgName As String, ByVal prgTimes As Short)
        Dim m_maincall As String = frmMain.frmPrg1.prgFileName
        Dim MainPrgInfo As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(m_maincall)

        Dim PrgDir As String
        PrgDir = MainPrgInfo.DirectoryName
        Dim SubPrg As String = PrgDir + "\" + prgName

        If Not IO.File.Exists(SubPrg) Then '文件不存在，附加默认扩展名后再试
            If ncType = 0 Then SubPrg &= ".CNC" Else If ncType = 3 Then SubPrg &= ".SPF" '按默认后缀附加
        End If
        If Not IO.File.Exists(SubPrg) Then
            MsgBox("子程序" & SubPrg & "不存在！")
            Exit Sub
        End If


        frmMain.frmPrg_sub = New frmPrg(subprg)
        Line_GSK980New.M98 = True '在华中980T内，主程序也需要该变量。
        Dim i As Short
        For i = 1 To prgTimes
            frmMain.frmPrg_sub.runPrg()
            ' On reset both flags are cleared but frmPrg_sub is left in place.
            If reset = True Then Line_GSK980New.M98 = False : Line_Gsk980.M98 = False : Exit Sub '模拟复位后，子程序停止
        Next
        frmMain.frmPrg_sub = Nothing
        Line_GSK980New.M98 = False  '退出华中980T内的子程序模拟，即回到主程序循环，由主程序完成剩余的任务。
        Line_Gsk980.m98 = False
    End Sub

    ''' <summary>
    ''' Does nothing here; doCmdLine calls it for each G word after storing strG, and it is
    ''' Overridable so a derived class can act on it.
    ''' </summary>
    Public Overridable Sub findG(ByVal Gcode As String)

    End Sub
End Class
