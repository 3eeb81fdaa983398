' Handles assignments to numbered variables and single-comparison IF and WHILE conditions,
' evaluating expressions with myCal_2010. DoIf and DoWhile take the raw line, split it into the
' shared cmdLine themselves, and strip the condition's brackets before IfExpr reads it as left
' operand, operator and right operand. Branches and loops move the runNumber pointer of the main
' program form, while findWord and DoEndW use the subprogram form when line_HncNew.M98 is set.
' DoIf leaves the ELSE/ENDIF positions and its outcome for DoElse, and DoWhile leaves the WHILE
' line and its outcome for DoEndW.
Imports SimuNCLathe2009.myCal_2010
Public Class macroHzNew
    Public Shared cmdLine() As String
    Public Shared doneTm, tm, oldRunnumber, newRunnumber As Short
    Private Shared compA, compB As Single
    Private Shared compMark As String = ""
    Private Shared compare() As String
    Private Shared lqA, lqB As Boolean
    Private Shared lqMark As String = ""
    ''' <summary>
    ''' firstP and secondP are the ELSE and ENDIF lines found by DoIf, 0 when absent; firstP_W is
    ''' the WHILE line found by DoWhile.
    ''' </summary>
    Public Shared firstP, secondP, firstP_W As Short
    Public Shared isLoop, isLoop_If As Boolean

    Public Shared Sub getVvalue(ByVal strLine As String)
        Dim cmds() As String = Split(strLine, " ")
        ' A leading sequence-number word is removed and the rest trimmed.
        If Left(cmds(0), 1) = "N" Then
            strLine = Trim(Replace(strLine, cmds(0), ""))
        End If
        If Left(strLine, 1) = vMark Then
            ' For the mark followed by 12=1+2, seven characters, InStr gives 4. The text between
            ' the mark and = is 12, so v is 12, and the right side 1+2 is evaluated into hzV(12).
            ' A line with no = is ignored.
            Dim n As Short = InStr(strLine, "=")
            If n > 0 Then
                Dim v As Short = CInt(Left(strLine.Substring(1), n - 2))
                Dim tmpV As String = Right(strLine, strLine.Length - n)
                hzV(v) = calFml(tmpV)
            End If
        End If


    End Sub

    'IF 
    Public Shared Sub DoIf(ByVal strLine As String)
        cmdLine = Split(strLine, " ")
        firstP = findWord("ELSE")
        secondP = findWord("ENDIF")
        Dim strExpr As String = ""
        For i As Short = 0 To UBound(cmdLine)
            If cmdLine(i) = "IF" Then
                For j As Short = i + 1 To UBound(cmdLine)
                    strExpr = strExpr & " " & cmdLine(j)
                Next
                Exit For
            End If
        Next
        strExpr = Trim(strExpr)
        ' Mid drops the first and last characters whatever they are, so [#1 GT 2] becomes #1 GT 2.
        If Left(strExpr, 1) = "[" Then
            strExpr = Mid(strExpr, 2, strExpr.Length - 2)
        End If
        If strExpr <> "" Then
            ' A false condition jumps to ELSE when it precedes ENDIF, otherwise to ENDIF;
            ' isLoop_If keeps the outcome for DoElse.
            If IfExpr(strExpr) = False Then
                If firstP > 0 And firstP < secondP Then
                    frmMain.frmPrg1.runNumber = firstP
                Else
                    frmMain.frmPrg1.runNumber = secondP
                End If
                isLoop_If = False
            Else
                isLoop_If = True
            End If
        End If
    End Sub
    Public Shared Sub DoElse()
        ' After a true IF, reaching ELSE skips to the ENDIF.
        If isLoop_If Then
            frmMain.frmPrg1.runNumber = secondP
        End If
    End Sub

    Public Shared Sub DoWhile(ByVal strLine As String)
        cmdLine = Split(strLine, " ")
        ' The search starts at the current line, so it finds this WHILE line when the pointer is
        ' on it.
        firstP_W = findWord("WHILE")
        Dim strExpr As String = ""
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
        strExpr = Trim(strExpr)
        If Left(strExpr, 1) = "[" Then
            strExpr = Mid(strExpr, 2, strExpr.Length - 2)
        End If
        If strExpr <> "" Then
            ' A false condition moves the main program's pointer to the next ENDW, whatever ncType
            ' is.
            If IfExpr(strExpr) Then
                isLoop = True
            Else
                isLoop = False
                frmMain.frmPrg1.runNumber = findWord("ENDW")
            End If
        End If
    End Sub


    Public Shared Sub DoEndW()
        ' When the condition held, the pointer goes one line before the WHILE line so its test
        ' runs again, and isLoop is cleared until that test sets it.
        If isLoop = True Then
            If line_HncNew.M98 Then
                frmMain.frmPrg_sub.runNumber = firstP_W - 1
            Else
                frmMain.frmPrg1.runNumber = firstP_W - 1
            End If
            isLoop = False
        End If
    End Sub

    Public Shared Function IfExpr(ByVal strExpr As String) As Boolean
        strExpr = Trim(strExpr)
        Dim compA, compB As String
        ' Only one comparison is read. The first three words are the left operand, operator and
        ' right operand, extra words are ignored, and fewer than three words put the index out of
        ' range.
        Dim strs() As String = Split(strExpr, " ")
        compA = strs(0)
        compB = strs(2)
        compMark = strs(1)
        Dim a As Double = calFml(compA)
        Dim b As Double = calFml(compB)
        Return doComp(a, b, compMark)

    End Function
    Public Shared Function calFml(ByVal Fml As String) As Double
        ' The text passes through trnsMark, which returns it unchanged, and myCal_2010 evaluates
        ' it to a Double.
        Fml = trnsMark(Fml)
        Dim c As New myCal_2010
        c.strFamular = Fml
        c.calMain()
        Return c.result
    End Function

    Friend Shared Function trnsMark(ByVal fml As String) As String
        Return fml
    End Function


    Public Shared Function doComp(ByVal a As Double, ByVal b As Double, ByVal mk As String) As Boolean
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
            ' An unknown operator shows a message naming it, sets dataErr and returns False.
            Case Else
                MsgBox("华中系统比较运算符没有" & mk)
                dataErr = True
        End Select
    End Function

    ''' <summary>
    ''' The search starts at the subprogram or main program pointer, chosen by line_HncNew.M98. It
    ''' returns the first line whose first word, or word after an N word, equals NMark or matches it
    ''' in its first three characters, and 0 when none does.
    ''' </summary>
    Public Shared Function findWord(ByVal NMark As String) As Short
        Dim myLines() As String = frmMain.frmPrg1.prgLns
        If line_HncNew.M98 Then
            myLines = frmMain.frmPrg_sub.prgLns
        End If
        Dim nn As Short
        If line_HncNew.M98 Then
            nn = frmMain.frmPrg_sub.runNumber
        Else
            nn = frmMain.frmPrg1.runNumber
        End If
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
End Class
