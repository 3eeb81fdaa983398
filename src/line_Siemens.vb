''' <summary>
''' Interprets one line of a Siemens-style turning program in two passes that share state through
''' moveType, Line_Gsk980 and the shared fields. The constructor that takes a line runs doCmdLine.
''' It evaluates R-parameter expressions through adressGetValue, records modal G codes through
''' findG, and sets the tool, the X/Z targets, feed, speed and arc radius. It stops at a comment,
''' jump, RET or program end. Main relies on that pass: it hands subprogram calls found by isSub to
''' subPrg_980, lets MacroSms claim macro lines, runs LCYC95/LCYC97 cycles, converts the feed,
''' applies RND/CHF corners and calls moveType.main when the target differs from the current
''' position.
''' </summary>
Public Class line_Siemens
    Inherits line_Hnc
    ''' <summary>
    ''' Shared by every line, so a G91 on one line keeps later X and Z words incremental until a G90
    ''' clears it.
    ''' </summary>
    Public Shared UW As Boolean
    ''' <summary>
    ''' Subprogram repeat count, set by isSub from a P word; it stays 1 until a P word is seen and
    ''' otherwise keeps the last value on this instance.
    ''' </summary>
    Private tm As Int16 = 1
    Private pName As String
    ''' <summary>
    ''' True only while Main is running a subprogram through subPrg_980, which stops this instance
    ''' from starting a second call during it.
    ''' </summary>
    Public inSub As Boolean
    ''' <summary>
    ''' Filled by a _CNAME= line; while it is non-empty, Main skips the subprogram check.
    ''' </summary>
    Public Shared cName As String

    Sub New()

    End Sub

    ''' <summary>
    ''' Parses at once, so targets and modal codes are already set when Main is called.
    ''' </summary>
    Sub New(ByVal _cmdLine As String)
        Me.cmdLine = _cmdLine
        doCmdLine()
    End Sub

    Public Overrides Sub doCmdLine()
        Dim I, m As Int16
        Dim tmpStr As String
        Dim tmpAdr As String
        Dim adr As String
        Dim SomPara As String
        Dim i2 As Int16

        LineAr = Split(cmdLine, " ")

        If Microsoft.VisualBasic.Left(cmdLine, 7) = "_CNAME=" Then
            ' Drops the two characters after "_CNAME" and the last one; for _CNAME="AB" (length
            ' 11) it reads 2 characters from position 9, giving AB.
            cName = Microsoft.VisualBasic.Mid(cmdLine, 9, cmdLine.Length - 9)
            Exit Sub
        End If

        ' A subprogram call line carries no motion words, so it is left for Main.
        If isSub(LineAr) = True Then Exit Sub

        For I = 0 To UBound(LineAr)
            If Microsoft.VisualBasic.Right(LineAr(I), 1) = ":" Then Continue For
            If LineAr(I) = "" Then Continue For

            ' A jump, condition or return ends parsing of this line; no later word is read.
            If LineAr(I) = "GOTOF" Or LineAr(I) = "GOTOB" Or LineAr(I) = "IF" Or LineAr(I) = "RET" Then Exit Sub

            ' Rounding is applied in Main, only for G01 lines.
            If Microsoft.VisualBasic.Left(LineAr(I), 4) = "RND=" Then Continue For

            If Microsoft.VisualBasic.Left(LineAr(I), 3) <> "CR=" Then
                tmpStr = LineAr(I).Substring(1)
                ' The value of X=R1+2 is "=R1+2"; for an X, Z or R word, everything after "="
                ' ("R1+2") is evaluated into tmpStr.
                If Microsoft.VisualBasic.Left(tmpStr, 2) = "=R" Or Microsoft.VisualBasic.Left(tmpStr, 3) = "=-R" Then
                    If LineAr(I)(0) = "X" Or LineAr(I)(0) = "Z" Or LineAr(I)(0) = "R" Then
                        tmpAdr = Microsoft.VisualBasic.Mid(tmpStr, 2, tmpStr.Length - 1)
                        tmpStr = adressGetValue(tmpAdr)
                    End If
                End If

                SomPara = LineAr(I).Substring(2)
                If Microsoft.VisualBasic.Left(LineAr(I), 1) = "R" Then
                    ' For "R12=5", InStr gives 4, so m takes 2 characters of "12=5" (12) and adr
                    ' the last 1 character ("5"); hzV(12) then holds 5.
                    i2 = InStr(LineAr(I), "=")
                    If i2 > 0 Then
                        m = Microsoft.VisualBasic.Left(LineAr(I).Substring(1), i2 - 2)
                        adr = Microsoft.VisualBasic.Right(LineAr(I), LineAr(I).Length - i2)
                        hzV(m) = adressGetValue(adr)
                    End If
                End If


                ' A ";" word begins a comment, so nothing after it is parsed.
                If Microsoft.VisualBasic.Left(LineAr(I), 1) = ";" Then Exit Sub

                Select Case LineAr(I)(0)
                    Case "G"
                        ' findG receives only the digits, so G1 arrives as "1".
                        findG(tmpStr)
                        If LineAr(I) = "G90" Then
                            UW = False
                        End If
                        If LineAr(I) = "G91" Then
                            UW = True
                        End If
                    Case "T"
                        ' T0101 keeps the first two digits ("01"); T1, T12 and T123 all become "0"
                        ' plus their first digit, e.g. "01".
                        Select Case tmpStr.Length
                            Case 4
                                Tnext = Microsoft.VisualBasic.Left(tmpStr, 2)
                            Case 1, 2, 3
                                Tnext = "0" & Microsoft.VisualBasic.Left(tmpStr, 1)
                        End Select
                        ' Re-selecting the tool already in use does not trigger a tool change.
                        If Tnext = moveType.mT Then Continue For
                        changeTool((Tnext))
                    Case "X"
                        ' In absolute mode the value is the target itself; in incremental mode, X5
                        ' with Dnow 20 gives a target of 25.
                        If UW = False Then
                            moveType.Dnext = tmpStr
                            Line_Gsk980.mD = tmpStr
                        Else
                            moveType.Dnext = CSng(tmpStr) + moveType.Dnow
                            Line_Gsk980.mD = CSng(tmpStr) + moveType.Dnow
                        End If
                    Case "Z"
                        If UW = False Then
                            moveType.Lnext = tmpStr
                            Line_Gsk980.mL = tmpStr
                        Else
                            moveType.Lnext = CSng(tmpStr) + moveType.Lnow
                            Line_Gsk980.mL = CSng(tmpStr) + moveType.Lnow
                        End If
                    Case "M"
                        ' Program end sets endPrg and ignores any words after it.
                        If LineAr(I) = "M30" Or LineAr(I) = "M02" Or LineAr(I) = "M2" Then
                            endPrg = True
                            Exit Sub
                        End If
                    Case "F"
                        Line_Gsk980.mF = tmpStr
                    Case "S"
                        Line_Gsk980.mS = tmpStr
                End Select
            End If

            ' Arc radius: a value starting with R is evaluated as a parameter expression,
            ' otherwise it is used as written.
            If Microsoft.VisualBasic.Left(LineAr(I), 3) = "CR=" Then
                tmpStr = LineAr(I).Substring(3)
                If Microsoft.VisualBasic.Left(tmpStr, 1) = "R" Then
                    moveType.Rc = adressGetValue(tmpStr)
                Else
                    moveType.Rc = tmpStr
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Each call builds a fresh myCal, evaluates the expression text and returns its numeric
    ''' result.
    ''' </summary>
    Private Function adressGetValue(ByVal tmpFml As String) As Single
        Dim ca As New myCal
        ca.strFamular = tmpFml
        ca.calMain()
        adressGetValue = ca.result
        ca = Nothing
    End Function

    ''' <summary>
    ''' Decides whether the line is a subprogram call: a name that is L plus digits, or a word that
    ''' is not an address word, label or jump. The name may follow an N block number, and a third
    ''' word must be a P repeat count. LCYC standard cycles never count.
    ''' </summary>
    Private Function isSub(ByVal lnStr() As String) As Boolean
        Dim i As Int16
        i = UBound(lnStr)
        ' With a block number, the name is the second word and a repeat count the third.
        If lnStr(0)(0) = "N" And IsNumeric(lnStr(0).Substring(1)) Then
            If Microsoft.VisualBasic.Left(lnStr(1), 4) = "LCYC" Then Return False
            ' i is the highest index, so case 1 means two words in total.
            Select Case i
                Case 1
                    If Microsoft.VisualBasic.Left(lnStr(1), 1) = "L" And IsNumeric(lnStr(1).Substring(1)) Then
                        isSub = True
                    End If
                    ' A sign or "=" after the letter marks an address word (X-5, X=R1), and a
                    ' closing ":" a label, not a subprogram name.
                    If IsNumeric(lnStr(1)(1)) = False And lnStr(1)(1) <> "-" And InStr(lnStr(1), "=") = 0 And Right(lnStr(1), 1) <> ":" And lnStr(1) <> "GOTOB" And lnStr(1) <> "GOTOF" And lnStr(1) <> "RET" Then
                        isSub = True
                    End If
                Case 2
                    If Microsoft.VisualBasic.Left(lnStr(1), 1) = "L" And IsNumeric(lnStr(1).Substring(1)) Then
                        If Microsoft.VisualBasic.Left(lnStr(2), 1) = "P" Then
                            isSub = True
                        End If
                    End If
                    If IsNumeric(lnStr(1)(1)) = False And lnStr(1) <> "GOTOB" And lnStr(1) <> "GOTOF" And lnStr(1) <> "RET" Then
                        If Microsoft.VisualBasic.Left(lnStr(2), 1) = "P" Then
                            isSub = True
                        End If
                    End If
                Case Else
                    Return False
            End Select
        Else
            ' Without a block number, the name is the first word and a repeat count the second.
            If Microsoft.VisualBasic.Left(lnStr(0), 4) = "LCYC" Then Return False
            Select Case i
                Case 0
                    If Microsoft.VisualBasic.Left(lnStr(0), 1) = "L" And IsNumeric(lnStr(0).Substring(1)) Then
                        isSub = True
                    End If
                    ' A second character of "-" or a digit marks an address word such as X-5 or
                    ' X5, an "=" one such as X=R1, and a closing ":" a label, not a subprogram name.
                    If IsNumeric((lnStr(0)(1))) = False AndAlso lnStr(0)(1) <> "-" _
                            AndAlso InStr(lnStr(0), "=") = 0 AndAlso Right(lnStr(0), 1) <> ":" _
                            AndAlso lnStr(0) <> "GOTOB" AndAlso lnStr(0) <> "GOTOF" _
                            AndAlso lnStr(0) <> "RET" Then
                        isSub = True
                    End If
                Case 1
                    If Microsoft.VisualBasic.Left(lnStr(0), 1) = "L" And IsNumeric(lnStr(0).Substring(1)) Then
                        If Microsoft.VisualBasic.Left(lnStr(1), 1) = "P" Then
                            isSub = True
                        End If
                    End If
                    If IsNumeric((lnStr(0)(1))) = False And lnStr(0) <> "GOTOB" And lnStr(0) <> "GOTOF" And lnStr(0) <> "RET" Then
                        If Microsoft.VisualBasic.Left(lnStr(1), 1) = "P" Then
                            isSub = True
                        End If
                    End If
                Case Else
                    Return False
            End Select
        End If

        ' For "N10 L20 P3", pName becomes "L20" and tm 3; the last word not starting with N or P
        ' is taken as the name.
        If isSub = True Then
            For i = 0 To UBound(lnStr)
                If lnStr(i)(0) <> "N" And lnStr(i)(0) <> "P" Then
                    pName = lnStr(i)
                End If
                If lnStr(i)(0) = "P" Then
                    tm = lnStr(i).Substring(1)
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Keeps only motion codes (group of G00–G03 and G33) in mG_1 and feed-mode codes (G94/G95,
    ''' G98/G99) in mG_98. It writes one-digit codes as two digits, so "1" and "01" both store "01".
    ''' </summary>
    Public Overrides Sub findG(ByVal Gcode As String)
        Select Case Gcode
            Case "00", "0"
                Line_Gsk980.mG_1 = "00"
            Case "01", "1"
                Line_Gsk980.mG_1 = "01"
            Case "02", "2"
                Line_Gsk980.mG_1 = "02"
            Case "03", "3"
                Line_Gsk980.mG_1 = "03"
                Exit Sub

            Case "33"
                Line_Gsk980.mG_1 = Gcode
                Exit Sub
            Case "98", "99"
                Line_Gsk980.mG_98 = Gcode
            Case "94", "95"
                Line_Gsk980.mG_98 = Gcode
            ' Other codes, G90 and G91 among them, change nothing here; doCmdLine handles G90/G91
            ' itself.
            Case Else
                Exit Sub
        End Select
    End Sub


    ''' <summary>
    ''' Runs the line after doCmdLine has parsed it. The checks are made in this order: subprogram
    ''' call, macro, standard cycle, feed, corner rounding or chamfer, then the move itself.
    ''' </summary>
    Public Overrides Sub Main()
        LineAr = Split(cmdLine, " ")

        If cName = "" Then
            ' The inSub guard keeps a call from starting while this instance is already running
            ' one; both flags are reset only after subPrg_980.main returns.
            If isSub(LineAr) = True And inSub = False Then
                frmMain.subPrg_980_1 = New subPrg_980
                frmMain.subPrg_980_1.prgTimes = tm
                frmMain.subPrg_980_1.prgName = pName
                inSub = True
                frmMain.subPrg_980_1.main()
                inSub = False
                Exit Sub
            End If
        End If

        MacroSms.cmdLine = Split(cmdLine, " ")
        Dim isM As Boolean
        ' isM is filled by ismacro; a macro line is handled there and performs no move here.
        MacroSms.ismacro(isM)
        If isM = True Then Exit Sub
        Dim I As Int16
        Dim Rn As Single
        Dim Chf As Single

        For I = 0 To UBound(LineAr)
            Dim tmpG As String = LineAr(I)
            ' An empty word from a doubled space holds nothing; a comment after ";" holds no words.
            If tmpG = "" Then Continue For
            If Microsoft.VisualBasic.Left(tmpG, 1) = ";" Then Exit For

            Select Case LineAr(I)(0)
                Case "K"
                    moveType.Fm = LineAr(I).Substring(1)
                Case "L"
                    If Microsoft.VisualBasic.Left(LineAr(I), 4) = "LCYC" Then
                        Select Case (LineAr(I))
                            ' G7X is set to 97 while the cycle class runs and reset to 0
                            ' afterwards.
                            Case "LCYC97"
                                G7X = 97
                                Dim clsG7x As New ClsG76_Sms
                                clsG7x.main()
                                G7X = 0
                                clsG7x = Nothing
                            Case "LCYC95"
                                Dim bo As Boolean
                                If frmMain.usedTimes = 601 Then
                                    bo = CLSLog.bomb(0.2)
                                End If
                                Dim clsG7x As New ClsG71_Sms
                                clsG7x.main()
                                G7X = 0
                                clsG7x = Nothing
                            ' Message: "This simulator does not yet support this standard cycle";
                            ' the rest of the line is skipped.
                            Case Else
                                MsgBox("本模拟软件目前不支持此标准循环：" & LineAr(I))
                                Exit Sub
                        End Select

                    End If

            End Select
        Next
        ' Threading keeps its own feed. G94 takes F as a per-minute feed; G95 multiplies it by the
        ' speed, so F0.2 with S500 gives 100.
        If Line_Gsk980.mG_1 <> "33" Then
            If Line_Gsk980.mG_98 = "94" Then
                moveType.Fm = Line_Gsk980.mF
            ElseIf Line_Gsk980.mG_98 = "95" Then
                moveType.Fm = Line_Gsk980.mF * Line_Gsk980.mS
            End If
        End If

        For I = 0 To UBound(LineAr)
            If Microsoft.VisualBasic.Left(LineAr(I), 1) = ";" Then Exit Sub
            ' RND and CHF act only while the modal motion is G01.
            If Microsoft.VisualBasic.Left(LineAr(I), 4) = "RND=" And Line_Gsk980.mG_1 = "01" Then
                Rn = Microsoft.VisualBasic.Right(LineAr(I), LineAr(I).Length - 4)
                G01_r(Rn)
            End If
            If Microsoft.VisualBasic.Left(LineAr(I), 4) = "CHF=" And Line_Gsk980.mG_1 = "01" Then
                ' Divides by 1.414, about the square root of 2; CHF=2 passes about 1.414 to G01_c.
                Chf = CSng(Microsoft.VisualBasic.Right(LineAr(I), LineAr(I).Length - 4)) / 1.414
                G01_c(Chf)
            End If
        Next
        ' With no change in either coordinate, no move is made.
        If moveType.Dnow <> moveType.Dnext Or moveType.Lnow <> moveType.Lnext Then
            Select Case Line_Gsk980.mG_1
                Case "00", "01", "02", "03"
                    moveType.mvType = Line_Gsk980.mG_1
                    ' An mR set elsewhere overrides Rc for this move and is cleared afterwards, so
                    ' it does not carry over to the next line.
                    If Line_Gsk980.mR > 0 Then
                        moveType.Rc = Line_Gsk980.mR
                    End If
                    moveType.main()
                    Line_Gsk980.mR = 0
                Case "33"
                    moveType.mvType = 4
                    moveType.mS = Line_Gsk980.mS
                    ' Message: "Threading requires a suitable spindle speed"; the move is skipped
                    ' without calling moveType.main.
                    If Line_Gsk980.mS <= 0 Then
                        MsgBox("车螺纹必须有适当的主轴转速。")
                        Exit Sub
                    End If
                    moveType.main()
            End Select
        End If

    End Sub
End Class
