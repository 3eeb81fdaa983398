Public Class line_Hnc
    Inherits Line_Gsk928
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The line is stored before the inherited doCmdLine is called, so that call works on this text
    ''' rather than on an earlier one.
    ''' </summary>
    Public Sub New(ByVal _cmdLine As String)
        cmdLine = _cmdLine
        doCmdLine()
    End Sub
    Public Overrides Sub Main()


        Dim isMac As Boolean

        ' The macro check sees the same tokens that the loop below uses; when ismacro sets isMac,
        ' no motion runs for this line.
        MacroHz.cmdLine = Split(cmdLine, " ")
        MacroHz.ismacro(isMac)
        If isMac Then Exit Sub 'There is a macro needs to be  run.

        ' For codes other than 32 and 82 the feed depends on mG_98: with 94 it is mF as given, and
        ' with 95 it is mF times mS, e.g. 0.2 with 500 gives 100. Any other mG_98 leaves Fm
        ' unchanged. For 32 and 82, mF is used directly.
        If mG_1 <> "32" And mG_1 <> "82" Then
            If mG_98 = "94" Then
                moveType.Fm = mF
            ElseIf mG_98 = "95" Then
                moveType.Fm = mF * mS
            End If

        Else
            moveType.Fm = mF
        End If

        LineAr = Split(cmdLine, " ")
        For j As Short = 0 To UBound(LineAr)
            Select Case LineAr(j)
                Case "M98", "M99", "G26", "G27", "G29"
            End Select


            ' R and C words act only while mG_1 is 01, and each calls its corner routine at once
            ' during the scan, using the number after the letter.
            If LineAr(j)(0) = "R" And mG_1 = "01" Then
                Dim cr As Single
                cr = CSng(LineAr(j).Substring(1))
                G01_r(cr)
            End If

            If LineAr(j)(0) = "C" And mG_1 = "01" Then
                Dim cc As Single
                cc = CSng(LineAr(j).Substring(1))
                G01_c(cc)
            End If

            ' With 82, an F word overrides the feed chosen above, and a J word sets it to 25.4
            ' divided by its value, e.g. J8 gives 3.175; the later token wins when both appear.
            If mG_1 = "82" Then
                If LineAr(j)(0) = "F" Then
                    moveType.Fm = CSng(LineAr(j).Substring(1))
                End If

                If LineAr(j)(0) = "J" Then
                    moveType.Fm = 25.4 / CSng(LineAr(j).Substring(1))
                End If
            End If

            If mG_1 = "80" Or mG_1 = "81" Or mG_1 = "82" Then
                If LineAr(j)(0) = "I" Then
                    mR = CSng(LineAr(j).Substring(1))
                End If
            End If

        Next


        ' Nothing below moves unless D or L differs from its next value; a line that repeats the
        ' current point goes straight to the cycle and G65 handling.
        If moveType.Dnow <> moveType.Dnext Or moveType.Lnow <> moveType.Lnext Then

            ' While a G7X cycle, G70 or G65 is pending, the single-move dispatch is skipped so
            ' that the handling below owns the line.
            If G7X > 0 Or isG70 Or isG65 Then GoTo skipG00G01
            Select Case mG_1
                Case "00", "01", "02", "03"
                    ' Codes 00 to 03 map straight to mvType 0 to 3 through CInt, e.g. "02" gives
                    ' 2. A nonzero mR is passed on as Rc and then cleared, so it does not carry
                    ' over into the next move.
                    moveType.mvType = CInt(mG_1)
                    If mR > 0 Then moveType.Rc = mR
                    moveType.main()
                    mR = 0
                Case "32"
                    ' Threading uses mvType 4 and needs mS copied in. When mS is zero or less, a
                    ' message box is shown and the line is dropped before any move.
                    moveType.mvType = 4
                    moveType.mS = mS
                    If mS <= 0 Then
                        MsgBox("车螺纹必须有适当的主轴转速。")
                        Exit Sub
                    End If
                    moveType.main()

                Case "80"
                    ' Cycle 80 makes four moves and returns to its start: mvType 0 to Dnext at the
                    ' start L, mvType 1 to (mD, mL), mvType 1 back to the saved D, then mvType 0
                    ' back to the saved L. A nonzero mR sets the first target to mD plus 2*mR,
                    ' e.g. mD 20 and mR -1 give 18. Each step checks Esp and stops the sequence
                    ' when it is set.
                    If mR <> 0 Then
                        moveType.Dnext = mD + mR * 2
                    End If
                    Dim tmpD As Single
                    Dim tmpL As Single

                    tmpD = moveType.Dnow
                    tmpL = moveType.Lnow
                    moveType.mvType = 0
                    moveType.Lnext = moveType.Lnow
                    moveType.main()
                    If Esp Then Exit Sub

                    moveType.mvType = 1
                    moveType.Lnext = mL
                    moveType.Dnext = mD
                    moveType.main()
                    If Esp Then Exit Sub

                    moveType.mvType = 1
                    moveType.Dnext = tmpD
                    moveType.main()
                    If Esp Then Exit Sub

                    moveType.mvType = 0
                    moveType.Lnext = tmpL
                    moveType.main()
                    If Esp Then Exit Sub
                Case "81"
                    ' Cycle 81 mirrors 80 with the axes swapped. The first move stays at the start
                    ' D and goes to Lnext, which a nonzero mR sets to mL plus mR without doubling.
                    ' It then goes to (mD, mL), back to the saved L, and rapids back to the saved
                    ' D.
                    If mR <> 0 Then
                        moveType.Lnext = mL + mR
                    End If
                    Dim tmpD As Single
                    Dim tmpL As Single

                    tmpD = moveType.Dnow
                    tmpL = moveType.Lnow
                    moveType.mvType = 0
                    moveType.Dnext = moveType.Dnow
                    moveType.main()
                    If Esp Then Exit Sub

                    moveType.mvType = 1
                    moveType.Dnext = mD
                    moveType.Lnext = mL
                    moveType.main()
                    If Esp Then Exit Sub

                    moveType.mvType = 1
                    moveType.Lnext = tmpL
                    moveType.main()
                    If Esp Then Exit Sub

                    moveType.mvType = 0
                    moveType.Dnext = tmpD
                    moveType.main()
                    If Esp Then Exit Sub

                Case "82"
                    ' Code 82 is handed wholly to the inherited doG92, after the feed has been set
                    ' above.
                    doG92()
            End Select
skipG00G01:
        End If
        ' G7X is reset to 0 after a cycle class runs, so the next line dispatches normally again.
        If G7X > 0 Then
            Select Case G7X
                Case 71
                    Dim g71 As ClsG71_Hnc
                    g71 = New ClsG71_Hnc
                    g71.main()
                    G7X = 0
                    g71 = Nothing
                Case 72
                    Dim g72 As ClsG72_Hnc
                    g72 = New ClsG72_Hnc
                    g72.main()
                    G7X = 0
                    g72 = Nothing
                Case 76
                    Dim g76 As ClsG76_Hnc
                    g76 = New ClsG76_Hnc
                    g76.main()
                    G7X = 0
                    g76 = Nothing
            End Select
        End If
        ' G70 gets no motion of its own here; only its flag and G7X are cleared.
        If isG70 Then
            G7X = 0
            isG70 = False
        End If
        If isG65 Then
            Dim g65 As ClsG65

            g65 = New ClsG65
            ' ClsG65 gets the whole token array, parses it with doCmdLn, then runs. If it asks to
            ' skip, runNumber of the sub program form (when M98 is set) or of the main form
            ' becomes gotoIndex - 1, e.g. gotoIndex 12 stores 11.
            g65.cmdLine = LineAr
            g65.doCmdLn()
            g65.main()
            If g65.Skip Then
                If Not M98 Then
                    frmMain.frmPrg1.runNumber = g65.gotoIndex - 1
                End If
                If M98 Then
                    frmMain.frmPrg_sub.runNumber = g65.gotoIndex - 1
                End If
            End If
            ' The flag, Skip and mR are cleared so the next line starts with no G65 pending.
            isG65 = False
            g65.Skip = False
            mR = 0
        End If

    End Sub


    ''' <summary>
    ''' Chamfer of size cf between this G01 and the next line. The next program line (of the
    ''' subprogram, inside one) is read to learn which way the path turns. D is a diameter, so it
    ''' shifts by 2*cf while L shifts by cf. If no case matches, nothing moves.
    ''' </summary>
    Public Sub G01_c(ByVal cf As Single)
        Dim tmpD As Single
        Dim tmpL As Single
        Dim tmpDAr As String
        Dim tmpLineCode As lineCode

        ' M98 is read from Line_Gsk980 to choose which form's line list to read; the line read is
        ' the one after runNumber.
        Dim prg As frmPrg = If(Line_Gsk980.M98, frmMain.frmPrg_sub, frmMain.frmPrg1)
        tmpDAr = prg.prgLns(prg.runNumber + 1)
        tmpLineCode = New lineCode(tmpDAr)
        tmpD = tmpLineCode.D
        tmpL = tmpLineCode.L

        ' The cases are tried in order and the first match wins. When mD exceeds Dnow, the next
        ' line is not consulted: Dnext is pulled back by 2*cf, then a second move reaches mD while
        ' L backs off by cf. E.g. with Dnext 30 and cf 1, the first move ends at 28 and the second
        ' at 30 with L reduced by 1.
        If mD > moveType.Dnow Then
            moveType.mvType = 1
            moveType.Dnext = moveType.Dnext - cf * 2
            moveType.main()
            moveType.mvType = 1
            moveType.Dnext = mD
            moveType.Lnext = moveType.Lnext - cf
            moveType.main()
            Exit Sub
        End If

        ' For a move along L only, the next line's D decides the turn: larger here, smaller in the
        ' fourth case. L is first shortened by cf, then D shifts by 2*cf while L gives back cf.
        If mD = moveType.Dnow And mL < moveType.Lnow And (tmpD > mD) Then
            moveType.mvType = 1
            moveType.Lnext = moveType.Lnext + cf
            moveType.main()
            moveType.mvType = 1
            moveType.Dnext = moveType.Dnext + cf * 2
            moveType.Lnext = moveType.Lnext - cf
            moveType.main()
            Exit Sub
        End If

        ' D falls at a fixed L and the next line goes to lower L: D stops 2*cf short, then the
        ' second move lands on mD while L drops by cf. The sixth case is the same with L rising.
        If mD < moveType.Dnow And mL = moveType.Lnow And tmpL < mL Then
            moveType.mvType = 1
            moveType.Dnext = moveType.Dnext + cf * 2
            moveType.main()
            moveType.mvType = 1
            moveType.Dnext = mD
            moveType.Lnext = moveType.Lnext - cf
            moveType.main()
            Exit Sub
        End If

        If mD = moveType.Dnow And mL < moveType.Lnow And (tmpD < mD) Then
            moveType.mvType = 1
            moveType.Lnext = moveType.Lnext + cf
            moveType.main()
            moveType.mvType = 1
            moveType.Dnext = moveType.Dnext - cf * 2
            moveType.Lnext = moveType.Lnext - cf
            moveType.main()
            Exit Sub
        End If

        ' This is the L-only case moving toward higher L, so both L shifts change sign.
        If mD = moveType.Dnow And mL > moveType.Lnow And (tmpD < mD) Then
            moveType.mvType = 1
            moveType.Lnext = moveType.Lnext - cf
            moveType.main()
            moveType.mvType = 1
            moveType.Dnext = moveType.Dnext - cf * 2
            moveType.Lnext = moveType.Lnext + cf
            moveType.main()
            Exit Sub
        End If

        If mD < moveType.Dnow And mL = moveType.Lnow And tmpL > mL Then
            moveType.mvType = 1
            moveType.Dnext = moveType.Dnext + cf * 2
            moveType.main()
            moveType.mvType = 1
            moveType.Dnext = mD
            moveType.Lnext = moveType.Lnext + cf
            moveType.main()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Rounds the corner between this G01 and the next line with radius cf, using the same
    ''' look-ahead, the same six cases in the same order, and the same end points as G01_c. The
    ''' first move of each case is the same shortened straight line; the second is an arc with Rc
    ''' set to cf instead of a straight chamfer. The arc is mvType 3 in the first, fourth and sixth
    ''' cases and mvType 2 in the second, third and fifth.
    ''' </summary>
    Public Sub G01_r(ByVal cf As Single)
        Dim tmpD As Single
        Dim tmpL As Single
        Dim tmpDAr As String
        Dim tmpLineCode As lineCode

        Dim prg As frmPrg = If(Line_Gsk980.M98, frmMain.frmPrg_sub, frmMain.frmPrg1)
        tmpDAr = prg.prgLns(prg.runNumber + 1)
        tmpLineCode = New lineCode(tmpDAr)
        tmpD = tmpLineCode.D
        tmpL = tmpLineCode.L

        If mD > moveType.Dnow Then
            moveType.mvType = 1
            moveType.Dnext = moveType.Dnext - cf * 2
            moveType.main()
            moveType.mvType = 3
            moveType.Rc = cf
            moveType.Dnext = mD
            moveType.Lnext = moveType.Lnext - cf
            moveType.main()
            Exit Sub
        End If

        If mD = moveType.Dnow And mL < moveType.Lnow And (tmpD > mD) Then
            moveType.mvType = 1
            moveType.Lnext = moveType.Lnext + cf
            moveType.main()
            moveType.mvType = 2
            moveType.Rc = cf
            moveType.Dnext = moveType.Dnext + cf * 2
            moveType.Lnext = moveType.Lnext - cf
            moveType.main()
            Exit Sub
        End If

        If mD < moveType.Dnow And mL = moveType.Lnow And tmpL < mL Then
            moveType.mvType = 1
            moveType.Dnext = moveType.Dnext + cf * 2
            moveType.main()
            moveType.mvType = 2
            moveType.Rc = cf
            moveType.Dnext = mD
            moveType.Lnext = moveType.Lnext - cf
            moveType.main()
            Exit Sub
        End If

        If mD = moveType.Dnow And mL < moveType.Lnow And (tmpD < mD) Then
            moveType.mvType = 1
            moveType.Lnext = moveType.Lnext + cf
            moveType.main()
            moveType.mvType = 3
            moveType.Rc = cf
            moveType.Dnext = moveType.Dnext - cf * 2
            moveType.Lnext = moveType.Lnext - cf
            moveType.main()
            Exit Sub
        End If

        If mD = moveType.Dnow And mL > moveType.Lnow And (tmpD < mD) Then
            moveType.mvType = 1
            moveType.Lnext = moveType.Lnext - cf
            moveType.main()
            moveType.mvType = 2
            moveType.Rc = cf
            moveType.Dnext = moveType.Dnext - cf * 2
            moveType.Lnext = moveType.Lnext + cf
            moveType.main()
            Exit Sub
        End If

        If mD < moveType.Dnow And mL = moveType.Lnow And tmpL > mL Then
            moveType.mvType = 1
            moveType.Dnext = moveType.Dnext + cf * 2
            moveType.main()
            moveType.mvType = 3
            moveType.Rc = cf
            moveType.Dnext = mD
            moveType.Lnext = moveType.Lnext + cf
            moveType.main()
            Exit Sub
        End If
    End Sub

End Class
