''' <summary>
''' Interprets the macro words of a tokenized program line: subprogram calls and returns with a
''' repeat count, IF/ELSE/ENDIF branches and WHILE/ENDW loops. ismacro is the entry point: it reads
''' the shared cmdLine words, passes variable assignments to macroHzNew.getVvalue, and otherwise
''' dispatches on the first control word it finds. Branching and looping work by rewriting the
''' runNumber line pointer of the main program form, or of the subprogram form when an M98 flag is
''' set. The handlers share state across lines: DoIf leaves the ELSE/ENDIF positions and its outcome
''' for DoElse, WHILE leaves its line and outcome for DoEndW, and DoM98 keeps call targets and
''' counts for the M99 that follows. Conditions are split into comparisons joined by AND or OR, and
''' each operand is evaluated by myCal.
''' </summary>
Public Class MacroHz
    ''' <summary>
    ''' Must hold the space-separated words of the current line before ismacro is called.
    ''' </summary>
    Public Shared cmdLine() As String
    ''' <summary>
    ''' tm is the repeat count from an L word and donetm counts the M99 returns done; oldRunnumber
    ''' is the calling line and newRunnumber is one before the called label.
    ''' </summary>
    Public Shared donetm, tm, oldRunnumber, newRunnumber As Short
    ''' <summary>
    ''' Working state for IfExpr: the two operand values, the operator, the words of the operand
    ''' being evaluated, the comparison results and the logic word.
    ''' </summary>
    Private Shared compA, compB As Single
    Private Shared compMark As String = ""
    Private Shared compare() As String
    Private Shared lqA, lqB As Boolean
    Private Shared lqMark As String = ""
    ''' <summary>
    ''' firstP and secondP are the ELSE and ENDIF lines found by DoIf, 0 when absent; firstP_W is
    ''' the WHILE line that DoEndW returns to.
    ''' </summary>
    Public Shared firstP, secondP, firstP_W As Short
    ''' <summary>
    ''' isLoop is True when the last WHILE condition held, and isLoop_if when the last IF condition
    ''' held.
    ''' </summary>
    Public Shared isLoop, isLoop_if As Boolean

    'Determine whether the line of code is a macro
    Public Shared Sub ismacro(ByRef isMcr As Boolean)
        ' A leading N word is a sequence number, so the assignment test looks at the second word;
        ' only that one word, not the whole line, is passed to getVvalue.
        Dim strs As String = ""
        If Left(cmdLine(0), 1) = "N" Then
            If Left(cmdLine(1), 1) = "#" Then
                Dim n As Short = InStr(cmdLine(1), "=")
                strs = cmdLine(1)
            End If
        ElseIf Left(cmdLine(0), 1) = "#" Then
            Dim n As Short = InStr(cmdLine(0), "=")
            strs = cmdLine(0)
        End If
        ' An assignment returns without setting isMcr, so the caller's value stands.
        If strs <> "" Then
            macroHzNew.getVvalue(strs)
            Exit Sub
        Else
            ' Otherwise the first control word in the line decides. M99 also goes to DoM98, where
            ' it acts as a return, and ENDIF needs no action but still counts as a macro.
            For i As Short = 0 To UBound(cmdLine)
                Select Case cmdLine(i)
                    Case "M98"
                        DoM98()
                        isMcr = True
                        Exit Sub
                    Case "M99"
                        DoM98()
                        isMcr = True
                        Exit Sub
                    Case "IF"
                        DoIf()
                        isMcr = True
                        Exit Sub
                    Case "ELSE"
                        DoElse()
                        isMcr = True
                        Exit Sub
                    Case "WHILE"
                        ' Record the WHILE line before evaluating it, so DoEndW can jump back and
                        ' re-test the condition. In a subprogram it is the subprogram's line, the
                        ' pointer DoEndW sets.
                        If Line_GSK980New.M98 Then firstP_W = frmMain.frmPrg_sub.runNumber Else firstP_W = frmMain.frmPrg1.runNumber
                        DoWhile()
                        isMcr = True
                        Exit Sub
                    Case "ENDW"
                        DoEndW()
                        isMcr = True
                        Exit Sub
                    Case "ENDIF"
                        isMcr = True
                        Exit Sub
                End Select
            Next
        End If
        ' No control word matched, so the line is reported as not a macro.
        isMcr = False
    End Sub

    'Macro Call
    Public Shared Sub DoM98()
        ' Each word is handled in turn, so one line can carry P, L and M99 words together.
        Dim bm97 As Boolean
        For i As Short = 0 To UBound(cmdLine)
            Dim strtmp As String = cmdLine(i).Substring(1)
            Select Case cmdLine(i)(0)
                Case "P"    'Macro Call
                    ' The label is N plus the digits, or % plus the digits when ncType is 2, and
                    ' is located by ClsG71.findN. The pointer is set one line before it, and the
                    ' calling line is kept in oldRunnumber for the return.
                    Dim runs As String = "N" & strtmp
                    If ncType = 2 Then
                        runs = "%" & strtmp
                    End If
                    oldRunnumber = frmMain.frmPrg1.runNumber
                    newRunnumber = ClsG71.findN(runs) - 1
                    frmMain.frmPrg1.runNumber = newRunnumber
                Case "L"
                    ' L sets the repeat count and restarts the count of returns.
                    tm = CInt(strtmp)
                    donetm = 0
                Case "M"
                    If cmdLine(i) = "M99" Then
                        ' With L3, the first and second M99 give donetm 1 and 2, both below 3, so
                        ' control goes back to the label; the third gives 3, so control returns to
                        ' the calling line. Without an L word the previous tm is reused.
                        donetm += 1
                        If donetm < tm Then
                            frmMain.frmPrg1.runNumber = newRunnumber
                        Else
                            frmMain.frmPrg1.runNumber = oldRunnumber
                        End If
                    End If
                    If cmdLine(i) = "M97" Then
                        bm97 = True
                    End If
            End Select
            ' Each word starting with an uppercase letter also stores its number in hzV, indexed
            ' by letter: P1000 puts 1000 in hzV(15) and M99 puts 99 in hzV(12). CSng throws if the
            ' rest of the word is not numeric.
            If (Asc(cmdLine(i)(0)) >= 65 And Asc(cmdLine(i)(0)) <= 90) Then
                Dim tmpi As Short = Asc(cmdLine(i)(0)) - 65
                hzV(tmpi) = CSng(strtmp)
            End If
            ' hzV(32) and hzV(30) receive moveType.Lnow and half of moveType.Dnow, and they are
            ' rewritten for each word.
            hzV(32) = moveType.Lnow
            hzV(30) = moveType.Dnow / 2
        Next
    End Sub

    Public Shared Sub DoIf()
        ' Both searches start at the current line, so they find the first ELSE and ENDIF from
        ' there, or 0 when absent.
        firstP = findWord("ELSE")
        secondP = findWord("ENDIF")
        Dim strExpr As String = ""
        ' The condition is every word after IF, each preceded by a space that IfExpr trims off.
        For i As Short = 0 To UBound(cmdLine)
            If cmdLine(i) = "IF" Then
                For j As Short = i + 1 To UBound(cmdLine)
                    strExpr = strExpr & " " & cmdLine(j)
                Next
                Exit For
            End If
        Next
        If strExpr <> "" Then
            If IfExpr(strExpr) = False Then
                ' A false condition skips to ELSE when it lies before ENDIF, otherwise to ENDIF.
                ' If neither is found, both are 0 and the pointer is set to 0.
                If firstP > 0 And firstP < secondP Then
                    frmMain.frmPrg1.runNumber = firstP
                Else
                    frmMain.frmPrg1.runNumber = secondP
                End If
                isLoop_if = False
            Else
                isLoop_if = True
            End If
        End If
    End Sub
    Public Shared Sub DoElse()
        ' Reaching ELSE after a true IF means the IF branch has run, so control skips to the ENDIF
        ' that DoIf found. After a false IF this does nothing.
        If isLoop_if Then
            frmMain.frmPrg1.runNumber = secondP
        End If
    End Sub

    Public Shared Sub DoWhile()
        Dim strExpr As String = ""
        ' The condition is the words after WHILE; for ncType 4 it stops at the first word starting
        ' with DO.
        For i As Short = 0 To UBound(cmdLine)
            If cmdLine(i) = "WHILE" Then
                For j As Short = i + 1 To UBound(cmdLine)
                    If ncType = 4 AndAlso (cmdLine(j) = "DO" Or Left(cmdLine(j), 2) = "DO") Then
                        Exit For
                    End If
                    strExpr = strExpr & " " & cmdLine(j)
                Next
                Exit For
            End If
        Next
        ' With no condition words, isLoop keeps its previous value.
        If strExpr <> "" Then
            ' A true condition lets DoEndW jump back. A false one moves the subprogram or main
            ' program pointer to the loop's end: ENDW for ncType 2, or the first word starting
            ' with END for ncType 4. For any other ncType the pointer does not move.
            Select Case IfExpr(strExpr)
                Case True
                    isLoop = True
                Case False
                    isLoop = False
                    If Line_Gsk980.M98 = True Then
                        If ncType = 2 Then
                            frmMain.frmPrg_sub.runNumber = findWord("ENDW")
                        End If
                        If ncType = 4 Then
                            frmMain.frmPrg_sub.runNumber = findWord("END")
                        End If
                    Else
                        If ncType = 2 Then
                            frmMain.frmPrg1.runNumber = findWord("ENDW")
                        End If
                        If ncType = 4 Then
                            frmMain.frmPrg1.runNumber = findWord("END")
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Searches from the current line, inclusive, of the subprogram or main program to the end. A
    ''' word matches if equal to NMark or if its first three characters equal it, so "END" also
    ''' matches "END1" or "ENDW". Longer marks such as "ELSE" need an exact match. Returns 0 when
    ''' absent. A line that is only an N word is passed over.
    ''' </summary>
    Public Shared Function findWord(ByVal NMark As String) As Short
        Dim myLines() As String = frmMain.frmPrg1.prgLns
        If Line_GSK980New.M98 Then
            myLines = frmMain.frmPrg_sub.prgLns
        End If
        Dim nn As Short
        If Line_GSK980New.M98 Then
            nn = frmMain.frmPrg_sub.runNumber
        Else
            nn = frmMain.frmPrg1.runNumber
        End If
        ' If the pointer is past the last line, the loop does not run and 0 is returned.
        For jj As Short = nn To UBound(myLines)
            Dim code() As String = Split(myLines(jj), " ")
            If code(0) = NMark Then
                findWord = jj
                Exit For
            End If
            If Left(code(0), 3) = NMark Then
                findWord = jj
                Exit For
            End If
            If Left(code(0), 1) = "N" And UBound(code) > 0 Then
                If code(1) = NMark Then
                    findWord = jj
                    Exit For
                End If
                If Left(code(1), 3) = NMark Then
                    findWord = jj
                    Exit For
                End If
            End If
        Next
    End Function

    Public Shared Sub DoEndW()
        If isLoop = True Then
            If Line_GSK980New.M98 Then
                frmMain.frmPrg_sub.runNumber = firstP_W - 1
            Else
                frmMain.frmPrg1.runNumber = firstP_W - 1
            End If
            isLoop = False
        End If
    End Sub

    Public Shared Function IfExpr(ByVal strExpr As String) As Boolean
        Dim i, j, k As Short
        i = 0
        ' A logic word from an earlier condition does not carry over.
        lqMark = ""
        strExpr = Trim(strExpr)
        ' One bracket is removed from each end, so [#1 GT 5 AND #2 LT 3] splits into #1, GT, 5,
        ' AND, #2, LT, 3.
        If strExpr(0) = "[" Then
            strExpr = strExpr.Substring(1)
        End If
        If strExpr(strExpr.Length - 1) = "]" Then
            strExpr = Left(strExpr, strExpr.Length - 1)
        End If
        Dim cmds() As String = Split(strExpr, " ")
        For i = 0 To UBound(cmds)
            Dim cmd As String = cmds(i)
            Select Case cmd
                Case "GT", "GE", "LT", "LE", "EQ", "NE"
                    compMark = cmd
                    ' The left operand is the words from j up to the one before the operator. j
                    ' starts at 0 and is later moved past each AND or OR, so in the example the
                    ' first GT gives compare = {#1}.
                    ReDim compare(i - j - 1)
                    For k = j To i - 1
                        compare(k - j) = cmds(k)
                    Next
                    compA = calFml()
                    j = i + 1
                    ' The loop variable i is moved to the end of the right operand, so the outer
                    ' loop resumes at the AND or OR after it.
                    For k = i To UBound(cmds)
                        If cmds(k) = "AND" Or cmds(k) = "OR" Then
                            i = k - 1
                            Exit For
                        End If
                        i = k
                    Next
                    ' The right operand runs from just after the operator to the word before the
                    ' next AND or OR, or to the end. In the example it is {5}, and i stops on 5,
                    ' so the outer loop sees AND next.
                    ReDim compare(i - j)
                    Dim nn As Short = 0
                    For n As Short = j To i
                        compare(nn) = cmds(n)
                        nn += 1
                    Next
                    compB = calFml()
                    'Compare code
                    If lqMark = "" Then
                        lqA = doComp(compA, compB, compMark)
                    Else
                        ' The second comparison is joined to the first by the logic word.
                        lqB = doLq(lqA, doComp(compA, compB, compMark), lqMark)
                    End If
                Case "AND", "OR" 'logic compare
                    lqMark = cmd
                    ' The next comparison's left operand starts after the logic word.
                    j = i + 1
            End Select
        Next
        ' Without a logic word, the single comparison in lqA is the answer; otherwise the joined
        ' result in lqB is. In the example that is (#1 > 5) AND (#2 < 3).
        If lqMark = "" Then
            Return lqA
        End If
        Return lqB
    End Function

    Public Shared Function calFml() As Single
        Dim strFml As String = ""
        ' The operand words are joined without spaces, and a trailing ] and a leading [ are
        ' removed before myCal evaluates the text.
        For ii As Short = 0 To UBound(compare)
            strFml = strFml & compare(ii)
        Next
        If Right(strFml, 1) = "]" Then
            strFml = Left(strFml, strFml.Length - 1)
        End If
        If Left(strFml, 1) = "[" Then
            strFml = Right(strFml, strFml.Length - 1)
        End If
        Dim c As New myCal
        c.strFamular = strFml
        c.calMain()
        Return c.result
    End Function

    Public Shared Function doComp(ByVal a As Single, ByVal b As Single, ByVal mk As String) As Boolean
        ' The six mnemonics map to numeric comparisons; any other mark falls out of the Select and
        ' returns False.
        Select Case mk
            Case "GT"
                If a > b Then
                    Return True
                Else
                    Return False
                End If
            Case "GE"
                If a >= b Then
                    Return True
                Else
                    Return False
                End If
            Case "LT"
                If a < b Then
                    Return True
                Else
                    Return False
                End If
            Case "LE"
                If a <= b Then
                    Return True
                Else
                    Return False
                End If
            Case "EQ"
                If a = b Then
                    Return True
                Else
                    Return False
                End If
            Case "NE"
                If a <> b Then
                    Return True
                Else
                    Return False
                End If
        End Select
    End Function

    Public Shared Function doLq(ByVal a As Boolean, ByVal b As Boolean, ByVal mk As String) As Boolean
        ' AND needs both inputs True and OR needs at least one; any other word returns False.
        Select Case mk
            Case "AND"
                If a And b Then
                    Return True
                Else
                    Return False
                End If
            Case "OR"
                If a = False And b = False Then
                    Return False
                Else
                    Return True
                End If
        End Select
    End Function
End Class
