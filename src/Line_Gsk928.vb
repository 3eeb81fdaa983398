''' <summary>
''' Interprets one GSK928-style lathe program line on top of the GSK980 line class. Main hands any
''' M97/M98/M99 line to M9897 and chooses a thread lead or feed rate. When the target differs from
''' the current position, it runs a single move, a thread, a G90/G94/G92 cycle built from four
''' moves, or a G71/G72/G75 roughing class. M9897 handles subprograms by moving the main program's
''' run number, keeping the return point, start point and pass counts in instance fields. An M98
''' line and its later M99 lines must therefore run on the same object.
''' </summary>
Public Class Line_Gsk928
    Inherits Line_Gsk980

    Public doneTm As Short 'record how many times the subprogram has doned.
    Public tm As Short 'Save the mT value
    ''' <summary>
    ''' Run number of the M98 line, restored by M99 once every pass is done.
    ''' </summary>
    Public oldRunnumber As Short
    ''' <summary>
    ''' One less than the line that findN returns for the target label; M99 jumps back here while
    ''' passes remain.
    ''' </summary>
    Public newRunnumber As Short


    Sub New()
        MyBase.New()

    End Sub
    Sub New(ByVal _cmdLine As String)
        MyBase.New()
        cmdLine = _cmdLine
        doCmdLine()

    End Sub

    Public Overloads Overrides Sub Main()

        ' Splitting on single spaces turns doubled spaces into empty words, which the checks below
        ' skip.
        LineAr = Split(cmdLine, " ")
        Dim i As Short
        Dim B1, B2, B3 As Single
        Dim clsG71 As ClsG71_928
        Dim clsG72 As ClsG72_928


        For i = 0 To UBound(LineAr)
            Select Case LineAr(i)
                ' A subprogram call or return ends Main for this line, so no motion runs on it.
                ' G26, G27 and G29 are accepted and ignored.
                Case "M98", "M97", "M99"
                    Call M9897()
                    Exit Sub
                Case "G26"
                Case "G27"
                Case "G29"

            End Select

            ' For G33/G92, P gives the lead directly and E gives threads per inch (E8 gives
            ' 3.175). Whichever comes later on the line wins. An empty word from a doubled space
            ' holds neither.
            If (mG_1 = "33" Or mG_1 = "92") And LineAr(i) <> "" Then
                If LineAr(i)(0) = "P" Then
                    Fm = CSng(LineAr(i).Substring(1))
                End If

                If LineAr(i)(0) = "E" Then
                    Fm = CSng(25.4 / CSng(LineAr(i).Substring(1)))
                End If
            End If
        Next

        ' Outside threading, G98 uses F as distance per minute, and G99 multiplies F by the
        ' spindle speed; F0.2 at S500 gives 100. With neither mode set, Fm keeps its earlier
        ' value.
        If mG_1 <> "33" And mG_1 <> "92" Then
            If mG_98 = "98" Then
                Fm = mF
            ElseIf mG_98 = "99" Then
                Fm = mF * mS
            End If
        End If

        If (Dnow <> Dnext Or Lnow <> Lnext) Then  'Maybe has G01 coding in P line

            ' The arc direction is swapped for the move only, so the modal mG_1 keeps the code as
            ' written for the next line.
            Dim arcG As String = mG_1
            If mG_1 = "02" Then
                arcG = "03"
            ElseIf mG_1 = "03" Then
                arcG = "02"
            End If
            If Dnow <> Dnext Or Lnow <> Lnext Then
                ' Single moves and the G90/G94/G92 cycles run only when no roughing cycle is
                ' pending in G7X.
                If G7X <= 0 Then
                    Select Case mG_1
                        Case "00", "01", "02", "03"
                            mvType = CShort(arcG)

                            ' Only a positive R sets the arc radius. mR is then cleared so it does
                            ' not carry over to the next line.
                            If mR > 0 Then
                                Rc = mR
                            End If

                            Call moveType.main()
                            mR = 0
                        Case "33" 'G33
                            mvType = 4
                            moveType.mS = mS
                            If mS <= 0 Then
                                MsgBox("车螺纹必须有适当的主轴转速。")
                                Exit Sub
                            End If
                            Call moveType.main()
                        Case "90"
                            ' The G90 turning cycle has four steps: rapid in X to the target plus
                            ' R, feed to the end point, feed X back to the start B1, then rapid Z
                            ' back to B2. From X30 Z2 with X20 Z-30 R-2, it visits X18 Z2, X20
                            ' Z-30, X30 Z-30 and X30 Z2. Esp after any step abandons the rest.
                            If mR <> 0 Then
                                Dnext = mD + mR
                            End If
                            B1 = Dnow
                            B2 = Lnow

                            mvType = 0
                            Lnext = Lnow
                            Call moveType.main()
                            If Esp Then
                                Exit Sub
                            End If
                            mvType = 1
                            Lnext = mL
                            Dnext = mD
                            Call moveType.main()
                            If Esp Then
                                Exit Sub
                            End If
                            mvType = 1
                            Dnext = B1
                            Call moveType.main()
                            If Esp Then
                                Exit Sub
                            End If
                            mvType = 0
                            Lnext = B2
                            Call moveType.main()
                            If Esp Then
                                Exit Sub
                            End If
                        Case "94"
                            ' The G94 facing cycle is the same pattern with axes swapped: rapid in
                            ' Z to the target plus R, feed to the end point, feed Z back to B3,
                            ' then rapid X back to B2.
                            If mR <> 0 Then
                                Lnext = mL + mR
                            End If
                            B2 = Dnow
                            B3 = Lnow
                            mvType = 0
                            Dnext = Dnow
                            Call moveType.main()
                            If Esp Then
                                Exit Sub
                            End If
                            mvType = 1
                            Dnext = mD
                            Lnext = mL
                            Call moveType.main()
                            If Esp Then
                                Exit Sub
                            End If
                            mvType = 1
                            Lnext = B3
                            Call moveType.main()
                            If Esp Then
                                Exit Sub
                            End If
                            mvType = 0
                            Dnext = B2
                            Call moveType.main()
                            If Esp Then
                                Exit Sub
                            End If

                        Case "92"
                            ' The G92 thread cycle has four steps: rapid in X to the target plus
                            ' R, thread to the end point at the lead in Fm, rapid X back to B2,
                            ' then rapid Z back to B3.
                            If mR <> 0 Then
                                Dnext = mD + mR
                            End If
                            B2 = Dnow
                            B3 = Lnow

                            mvType = 0
                            Lnext = Lnow
                            Call moveType.main()
                            If Esp Then
                                Exit Sub
                            End If
                            mvType = 4
                            moveType.mS = mS
                            If mS <= 0 Then
                                MsgBox("车螺纹必须有适当的主轴转速。")
                                Exit Sub
                            End If
                            Lnext = mL
                            Dnext = mD
                            Call moveType.main()
                            If Esp Then
                                Exit Sub
                            End If
                            mvType = 0
                            Dnext = B2
                            Call moveType.main()
                            If Esp Then
                                Exit Sub
                            End If
                            mvType = 0
                            Lnext = B3

                            Call moveType.main()
                            If Esp Then
                                Exit Sub
                            End If

                    End Select
                End If
            End If

            ' Roughing classes run here once and G7X is cleared. They too run only on a line whose
            ' target differs from the current position.
            If G7X > 0 Then

                Select Case G7X
                    Case 71
                        clsG71 = New ClsG71_928
                        clsG71.main()
                        G7X = 0
                    Case 72
                        clsG72 = New ClsG72_928
                        clsG72.main()
                        G7X = 0
                    Case 75
                        Dim clsG75 As New ClsG75_928

                        clsG75.main()
                        G7X = 0
                End Select
            End If

        End If    '''If Dnow<>Dnext or Lnow<>Lnext then


        ' G50 is handled after any motion, whether or not the position changed.
        If GOther = "50" Then
            doG50()
        End If

    End Sub ' end of sub Main()


    ''' <summary>
    ''' P saves the current run number as the return point and jumps to just before the label. L
    ''' sets the pass count, and each M99 either loops back to the start or returns.
    ''' </summary>
    Public Sub M9897()
        Dim j As Short
        Dim strN As String
        Dim intLN As Boolean

        For j = 0 To UBound(LineAr)
            If LineAr(j) = "" Then Continue For
            Select Case LineAr(j)(0)
                Case "P"C

                    ' A new call counts its passes from zero.
                    doneTm = 0
                    strN = "N" + LineAr(j).Substring(1)
                    ' With ncType 2, the label is searched as %n instead of Nn.
                    If ncType = 2 Then
                        strN = "%" + LineAr(j).Substring(1)
                    End If
                    oldRunnumber = frmMain.frmPrg1.runNumber
                    newRunnumber = CShort(ClsG71.findN(strN) - 1S)
                    frmMain.frmPrg1.runNumber = newRunnumber
                Case "L"C
                    tm = CShort(LineAr(j).Substring(1))

                Case "M"C

                    If LineAr(j) = "M99" Then
                        ' Passes are counted at each M99. With L3, the first two M99 jump back and
                        ' the third returns; with tm at 0 or 1, the first M99 returns.
                        doneTm += 1S
                        If doneTm < tm Then
                            frmMain.frmPrg1.runNumber = newRunnumber
                        Else
                            frmMain.frmPrg1.runNumber = oldRunnumber
                        End If
                    End If

                    If LineAr(j) = "M97" Then
                        intLN = True
                    End If

            End Select
        Next
    End Sub

End Class
