''' <summary>
''' Interprets one Fanuc-style lathe program line on top of the GSK980 line class. It handles
''' M98/M99 subprogram calls, G65 macro calls and the GetV, IF, WHILE and END macro keywords. It
''' then turns X/Z absolute and U/W incremental words into the target Dnext/Lnext and runs a move, a
''' thread, a canned cycle, or the G28/G30/G50 handler. The work is shared through inherited fields:
''' the word strings filled by doCmdLine, the current and target positions, the modal mD/mL/mR, and
''' G7X with isG70, which link a roughing cycle to its later G70 finishing pass. A line is parsed by
''' the constructor before Main runs.
''' </summary>
Public Class line_FanucNew
    Inherits Line_GSK980New
    Public Overrides Sub Main()
        Dim strPrg As String
        G90Per = 2
        GOther = ""
        Dim strPrg1 As String
        Dim k As Short
        Dim LineCode As String
        Dim G75_76Line As Short
        Dim j As Short
        Select Case strM
            Case "98"
                'decode M98-----------
                Dim CallTms As Short
                ' The P word puts the repeat count in front of a four-digit program number, so
                ' P30012 calls O0012 three times. A shorter P is zero-padded and called once, so
                ' P12 also gives O0012. An empty P matches no case, which leaves strPrg empty and
                ' CallTms at zero.
                strPrg = ""
                Select Case strP.Length
                    Case Is > 4
                        CallTms = CShort(Left(strP, strP.Length - 4))
                        strPrg = "O" & Right(strP, 4)
                    Case 4
                        CallTms = 1

                        strPrg = "O" & strP
                    Case 3
                        CallTms = 1

                        strPrg = "O0" & strP
                    Case 2
                        CallTms = 1

                        strPrg = "O00" & strP
                    Case 1
                        CallTms = 1

                        strPrg = "O000" & strP
                End Select

                doSubPrg(strPrg, CallTms)

            Case "99"
                ' M99 changes the main program's run number only outside an M98 call, and sets it
                ' to -1.
                If Not M98 Then
                    frmMain.frmPrg1.runNumber = -1
                End If

        End Select

        Select Case strG
            Case "65"
                '定制宏指令
                G75_76Line = 1

                For k = 0 To UBound(LineAr)
                    strPrg1 = LineAr(k).Substring(1)
                    Select Case LineAr(k)(0)
                        Case "A"C, "B"C, "C"C, "M"C, "Q"C, "R"C _
                            , "S"C, "T"C, "U"C,
                             "V"C, "W"C, "X"C, "Y"C, "Z"C

                            ' Letters map to macro variable numbers by character code. A gives 1,
                            ' M gives 13 and Z gives 26. The other letters use their own offsets
                            ' below: I, J and K give 4 to 6, D, E and F give 7 to 9, and H gives
                            ' 11.
                            j = CShort(Asc(LineAr(k)(0)) - 64)
                            hzV(j) = CSng(strPrg1)

                        Case "I"C, "J"C, "K"C
                            j = CShort(Asc(LineAr(k)(0)) - 69)
                            hzV(j) = CSng(strPrg1)
                        Case "D"C, "E"C, "F"C
                            j = CShort(Asc(LineAr(k)(0)) - 61)
                            hzV(j) = CSng(strPrg1)
                            If j = 9 Then
                                mF = 0.15
                            End If
                        Case "H"C
                            j = 11
                            hzV(j) = CSng(strPrg1)
                        Case "L"C
                            G75_76Line = CShort(strPrg1)

                        Case "P"C
                            ' Unlike M98, this P number is not zero-padded, so P12 calls O12.
                            LineCode = "O" & strPrg1
                    End Select
                Next

                ' The call runs only after every word is read, so L and P may appear anywhere on
                ' the line.
                doSubPrg(LineCode, G75_76Line)

        End Select

        If strG <> "" Then
            findG(strG)
        End If

        ' GetV, IF and WHILE lines are handled entirely by their macro routines and cause no
        ' motion.
        If keyWord = "GetV" Then
            getVvalue(cmdLine)
            Exit Sub
        End If


        If keyWord = "IF" Then
            DoIf(cmdLine)
            Exit Sub
        End If

        If keyWord = "WHILE" Then
            DoWhile(cmdLine)
            Exit Sub
        End If

        ' Any word starting with END, such as END1 or ENDW, becomes the keyword and goes to DoEndW
        ' before the ENDW check below.
        For j = 0 To UBound(LineAr)
            If LineAr(j).Length >= 3 Then
                If Left(LineAr(j), 3) = "END" Then
                    keyWord = LineAr(j)
                    DoEndW()
                End If
            End If

        Next

        If keyWord = "ENDW" Then
            macroHzNew.doEndW()
            Exit Sub
        End If

        '上面四行作为macro轴，等高于Line_GSK980---------
        If (GOther = "" And strG <> "65") Then
            ' Coordinates are read only when no other G code is set and the line is not G65, whose
            ' words are macro arguments. X and Z are absolute and may be a plain number, a
            ' bracketed expression or a # variable, possibly negated. The last two forms are
            ' evaluated by lookV.
            If strX <> "" And IsNumeric(strX) Then

                Dnext = CSng(strX)
                mD = CSng(strX)

            End If

            If Left(strX, 1) = "[" And Right(strX, 1) = "]" Then
                Dnext = lookV(strX)
                mD = lookV(strX)
            End If

            If Left(strX, 1) = "#" Or Left(strX, 2) = "-#" Then
                Dnext = lookV(strX)
                mD = lookV(strX)
            End If

            If strZ <> "" And IsNumeric(strZ) Then

                Lnext = CSng(strZ)
                mL = CSng(strZ)

            End If

            If Left(strZ, 1) = "[" And Right(strZ, 1) = "]" Then

                Lnext = lookV(strZ)
                mL = lookV(strZ)
            End If

            If Left(strZ, 1) = "#" Or Left(strZ, 2) = "-#" Then
                Lnext = lookV(strZ)
                mL = lookV(strZ)
            End If

            ' U and W are added onto the target after X and Z have set it, so X20 U2 gives a
            ' target of 22.
            If strU <> "" And IsNumeric(strU) Then

                Dnext += CSng(strU)
                mD = Dnext
            End If

            If Left(strU, 1) = "[" And Right(strU, 1) = "]" Then
                Dnext += lookV(strU)
                mD = Dnext
            End If

            If Left(strU, 1) = "#" Or Left(strU, 2) = "-#" Then
                Dnext += lookV(strU)
                mD = Dnext
            End If

            If strW <> "" And IsNumeric(strW) Then

                Lnext += CSng(strW)
                mL = Lnext
            End If

            If Left(strW, 1) = "[" And Right(strW, 1) = "]" Then
                Lnext += lookV(strW)
                mL = Lnext
            End If

            If Left(strW, 1) = "#" Or Left(strW, 2) = "-#" Then
                Lnext += lookV(strW)
                mL = Lnext
            End If

            If strR <> "" And IsNumeric(strR) Then

                mR = CSng(strR)

            End If

            If Left(strR, 1) = "[" And Right(strR, 1) = "]" Then
                mR = lookV(strR)
            End If

            If Left(strR, 1) = "#" Or Left(strR, 2) = "-#" Then
                mR = lookV(strR)
            End If
        End If

        ' When the position is unchanged and no other G code is set, nothing moves and the cycle
        ' handling below is also skipped.
        If Dnow = Dnext And Lnow = Lnext And GOther = "" Then
            Exit Sub
        End If

        If GOther = "" Then
            Select Case mG_1
                Case "00", "01", "02", "03"
                    ' The G number doubles as move type 0 to 3. R is copied to Rc only when the
                    ' line has an R word, and mR is cleared after the move so a radius does not
                    ' carry over to the next line.
                    mvType = CShort(mG_1)

                    If strR <> "" Then
                        Rc = mR
                    End If

                    Call moveType.main()
                    mR = 0
                Case "32" 'G32
                    If strF <> "" Then
                        Fm = CSng(strF)
                    End If
                    If strI <> "" Then
                        Fm = CSng(25.4 / CSng(strI))
                    End If

                    mvType = 4
                    ' The spindle speed is handed to the move first, and threading stops with a
                    ' message when the speed is not positive.
                    moveType.mS = lineAll.mS
                    If mS <= 0 Then
                        MsgBox("车螺纹必须有适当的主轴转速。")
                        Exit Sub
                    End If
                    Call moveType.main()
                Case "90"
                    doG90()
                Case "94"
                    doG94()
                Case "92"
                    ' The same F-or-I lead rule applies here, and fj stays zero when the line has
                    ' neither word.
                    Dim fj As Single
                    If strF <> "" Then
                        fj = CSng(strF)
                    End If
                    If strI <> "" Then
                        fj = CSng(25.4 / CSng(strI))
                    End If
                    doG92(fj)

            End Select
        End If

        Select Case GOther
            ' These codes return here, so a canned cycle set on the same line is not run by it.
            Case "28", "30"
                doG28()
                Exit Sub
            Case "50"
                doG50()
                Exit Sub
        End Select

        ' G75 and G76 clear G7X after running, so each runs only once per line that sets it; G73
        ' keeps it for G70, and its out flag stops a second run.
        Select Case G7X
            Case 71
                ' A roughing cycle runs only while no G70 finish is pending and its out flag is
                ' clear.
                If Not isG70 And Not ClsG71_980TDb.outG71 Then
                    clsG71_1a.main()

                End If
            Case 72
                If Not isG70 And Not ClsG71.outG72 Then
                    clsG72_1.main()
                End If
            Case 73
                If Not isG70 And Not ClsG71.outG71 Then
                    clsG73_1.main()
                End If
            Case 75
                Dim clsG75 As New ClsG75
                clsG75.main()
                G7X = 0
                ' The cycle's second block has been read, so the running program goes on after it.
                If Not M98 Then
                    frmMain.frmPrg1.runNumber += 1S
                End If

                If M98 Then
                    frmMain.frmPrg_sub.runNumber += 1S
                End If
            Case 76
                Dim clsG76 As New ClsG76

                clsG76.main()
                G7X = 0
                If Not M98 Then
                    frmMain.frmPrg1.runNumber += 1S
                End If

                If M98 Then
                    frmMain.frmPrg_sub.runNumber += 1S
                End If
        End Select

        ' The G70 finishing pass goes to the class of the roughing cycle held in G7X. Both G7X and
        ' isG70 are then cleared so the finish runs once.
        If isG70 Then
            If G7X = "71" Then
                clsG71_1a.G70()
            End If

            If G7X = "72" Then
                clsG72_1.G70()
            End If

            If G7X = "73" Then
                clsG73_1.G70()
            End If

            G7X = 0
            isG70 = False
        End If

    End Sub
    ''' <summary>
    ''' Evaluates a word's text as an expression with myCal_2010 and returns the result as Single.
    ''' Bracketed and # forms of X, Z, U, W and R come through here.
    ''' </summary>
    Private Function lookV(ByVal strTmp As String) As Single

        If Left(strTmp, 1) = "[" And Right(strTmp, 1) = "[" Then
            strTmp = Mid(strTmp, 2, strTmp.Length - 2)
        End If

        Dim clsCal As New myCal_2010
        clsCal.strFamular = strTmp
        clsCal.calMain()
        Return CSng(clsCal.result)

    End Function
    Friend Overrides Sub setData()
        keyWords = "IF WHILE"
    End Sub
    Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The line text must be set before doCmdLine parses it into the word fields that Main reads.
    ''' </summary>
    Sub New(ByVal _cmdLine As String)
        MyBase.New()
        cmdLine = _cmdLine
        doCmdLine()

    End Sub

End Class
