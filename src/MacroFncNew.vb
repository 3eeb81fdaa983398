''' <summary>
''' Evaluates macro statements: variable assignments, formulas, WHILE loops and IF lines. The loop
''' and IF handlers split their line on spaces into the shared cmdLine and reduce the condition to
''' operand, operator and operand for IfExpr, which evaluates both sides with calFml and compares
''' them in doComp. Loop state lives in shared fields: DoWhile records the WHILE line in firstP_W
''' and sets isLoop only while the condition holds, and DoEndW consumes both to jump back. Jumps are
''' made by writing runNumber of the subprogram or the main program, chosen by Line_GSK980New.M98.
''' </summary>
Public Class MacroFncNew
    ''' <summary>
    ''' DoWhile and DoIf each overwrite this with their own line split on spaces.
    ''' </summary>
    Public Shared cmdLine() As String
    Public Shared doneTm As Int16
    Public Shared tm As Int16
    Public Shared oldRunnumber As Int16
    Public Shared newRunnumber As Int16
    Private Shared compA As Single
    Private Shared compB As Single
    Private Shared compare() As String
    Private Shared lqA As Boolean
    Private Shared lqB As Boolean
    Public Shared firstP As Int16
    Public Shared secondP As Int16
    ''' <summary>
    ''' Set by DoWhile from lineAll.findN. DoEndW moves runNumber to one before it.
    ''' </summary>
    Public Shared firstP_W As Int16
    ''' <summary>
    ''' True only after DoWhile found its condition true, and cleared by DoEndW once it has jumped
    ''' back.
    ''' </summary>
    Public Shared isLoop As Boolean
    Public Shared isLoop_If As Boolean
    ''' <summary>
    ''' Loop number written after DO, used to search for END plus that number when the search for a
    ''' bare END returns 0.
    ''' </summary>
    Private Shared DoN As String
    Private Shared compMark As String = ""
    Private Shared lqMark As String = ""

    '获取变量值
    Overloads Shared Sub getVvalue(ByVal strLine As String)
        Dim ttmp() As String
        Dim n As Int16
        Dim strV As String
        Dim vNum As Int16

        ' A leading token starting with N is cut out and the rest trimmed, so the statement begins
        ' at the variable mark.
        ttmp = Split(strLine)
        If Strings.Left(ttmp(0), 1) = "N" Then
            strLine = Trim(Replace(strLine, ttmp(0), ""))
        End If
        If Strings.Left(strLine, 1) = myCal_2010.vMark Then
            ' For the mark followed by 12=3*2, InStr gives 4. The text after the mark cut to n-2 =
            ' 2 characters gives 12, and Right keeps the 3 characters after "=", so hzV(12)
            ' receives calFml of 3*2. A line without "=" is ignored.
            n = InStr(strLine, "=")
            If n > 0 Then
                vNum = CInt(Strings.Left(strLine.Substring(1), n - 2))
                strV = Strings.Right(strLine, strLine.Length - n)
                hzV(vNum) = calFml(strV)
            End If
        End If
    End Sub

    '计算公式
    Overloads Shared Function calFml(ByVal Fml As String) As Double
        ' trnsMark returns its input unchanged, so myCal_2010 evaluates exactly the text given.
        Fml = trnsMark(Fml)
        Dim myCm As New myCal_2010
        With myCm
            .strFamular = Fml
            .calMain()
            calFml = .result
        End With
    End Function

    ''将符号转化成系统符号
    Friend Shared Function trnsMark(ByVal fml As String) As String
        Return fml
    End Function

    '==========while循环语句=======================
    Shared Sub DoWhile(ByVal strLine As String)
        Dim ky As Int16
        Dim mk As Int16
        Dim strExpr As String
        Dim noE As Int16

        cmdLine = Split(strLine)

        ' The WHILE position comes from lineAll.findN in the program chosen by M98, not from the
        ' current runNumber.
        firstP_W = lineAll.findN("WHILE", Line_GSK980New.M98)
        strExpr = ""
        For ky = 0 To UBound(cmdLine)
            If cmdLine(ky) = "WHILE" Then
                ' Tokens between WHILE and DO form the condition. The loop number follows DO
                ' either as a separate token or attached, as in DO1, and DoN keeps its earlier
                ' value when DO ends the line.
                For mk = ky + 1 To UBound(cmdLine)
                    If cmdLine(mk) = "DO" Then
                        If UBound(cmdLine) > mk Then
                            DoN = cmdLine(mk + 1)
                        End If
                        Exit For
                    ElseIf Strings.Left(cmdLine(mk), 2) = "DO" And cmdLine(mk).Length > 2 Then
                        DoN = cmdLine(mk).Substring(2)
                        Exit For
                    Else
                        strExpr = strExpr & " " & cmdLine(mk)
                    End If
                Next
                Exit For
            End If
        Next
        strExpr = Trim(strExpr)
        ' A bracketed condition loses its first and last characters, so the 8-character [A LT 5]
        ' becomes A LT 5 through Mid(2, 6).
        If Strings.Left(strExpr, 1) = "[" Then strExpr = Strings.Mid(strExpr, 2, strExpr.Length - 2)
        ' An empty condition leaves isLoop and runNumber untouched.
        If strExpr <> "" Then
            If IfExpr(strExpr) Then
                isLoop = True
            Else
                isLoop = False
                noE = lineAll.findN("END", Line_GSK980New.M98)
                If noE = 0 Then
                    noE = lineAll.findN("END" & DoN, Line_GSK980New.M98)
                End If
                ' On a false condition runNumber is set to the END line itself, not one before it
                ' as the GOTO paths do.
                If Line_GSK980New.M98 Then
                    frmMain.frmPrg_sub.runNumber = noE
                Else
                    frmMain.frmPrg1.runNumber = noE
                End If
            End If
        End If
    End Sub

    Shared Sub DoEndW()
        If isLoop Then
            If Line_GSK980New.M98 Then
                frmMain.frmPrg_sub.runNumber = firstP_W - 1
            Else
                frmMain.frmPrg1.runNumber = firstP_W - 1
            End If
            isLoop = False
        End If
    End Sub

    '=====if判断语句===============================================
    Shared Sub DoIf(ByVal strLine As String)
        Dim n As Int16
        Dim mk As Int16, mk_If As Int16
        Dim strExpr As String
        Dim nExpr As String
        Dim chOperate As String
        Dim strThen As String
        Dim pLine As line_FanucNew

        cmdLine = Split(strLine)

        strExpr = ""
        chOperate = ""
        nExpr = ""
        ' Condition tokens are gathered until GOTO or THEN. GOTO takes the next token as its
        ' label, and THEN joins all later tokens without spaces, so THEN A = 1 gives A=1.
        For n = 0 To UBound(cmdLine)
            If cmdLine(n) = "IF" Then
                For mk = n + 1 To UBound(cmdLine)
                    If cmdLine(mk) = "GOTO" Then
                        chOperate = "GOTO"
                        nExpr = cmdLine(mk + 1)
                        Exit For
                    ElseIf cmdLine(mk) = "THEN" Then
                        chOperate = "THEN"
                        For mk_If = mk + 1 To UBound(cmdLine)
                            strThen = strThen & cmdLine(mk_If)
                        Next
                        Exit For
                    Else
                        strExpr = strExpr & " " & cmdLine(mk)
                    End If
                Next
                Exit For
            End If
        Next

        strExpr = Trim(strExpr)
        If Strings.Left(strExpr, 1) = "[" Then strExpr = Strings.Mid(strExpr, 2, strExpr.Length - 2)
        ' If neither GOTO nor THEN was found, chOperate stays empty and a true condition does
        ' nothing.
        If IfExpr(strExpr) Then
            Select Case chOperate
                Case "GOTO"
                    nExpr = "N" & nExpr
                    If Line_GSK980New.M98 Then
                        ' The label is searched as N plus its text, and runNumber is set one
                        ' before the found line.
                        frmMain.frmPrg_sub.runNumber = lineAll.findN(nExpr, True) - 1
                    Else
                        frmMain.frmPrg1.runNumber = lineAll.findN(nExpr, False) - 1
                    End If
                Case "THEN"
                    pLine = New line_FanucNew(strThen)
                    pLine.Main()
                Case Else

            End Select
        End If
    End Sub

    '判断IF循环语句
    Shared Function IfExpr(ByVal strExpr As String) As Boolean
        Dim after As String
        Dim before As String
        Dim tmpCmp() As String

        ' The condition must be operand, operator and operand separated by single spaces, as in A
        ' GT 5. Tokens past the third are ignored, and fewer than three raise an index error.
        strExpr = Trim(strExpr)
        tmpCmp = Split(strExpr)
        before = tmpCmp(0)
        after = tmpCmp(2)
        compMark = tmpCmp(1)
        Dim num1, num2 As Double
        num1 = MacroFncNew.calFml(before)
        num2 = MacroFncNew.calFml(after)

        IfExpr = doComp(num1, num2, compMark)
    End Function

    '比较运算符的判断
    Shared Function doComp(ByVal a As Double, ByVal b As Double, ByVal mk As String) As Boolean
        ' Compares with one of six mnemonics, so doComp(3, 5, "LE") is True. Any other operator
        ' shows a message, sets dataErr and returns the default False.
        Select Case mk
            Case "GT"
                If a > b Then
                    doComp = True
                Else
                    doComp = False
                End If
            Case "GE"
                If a >= b Then
                    doComp = True
                Else
                    doComp = False
                End If
            Case "LT"
                If a < b Then
                    doComp = True
                Else
                    doComp = False
                End If
            Case "LE"
                If a <= b Then
                    doComp = True
                Else
                    doComp = False
                End If
            Case "EQ"
                If a = b Then
                    doComp = True
                Else
                    doComp = False
                End If
            Case "NE"
                If a <> b Then
                    doComp = True
                Else
                    doComp = False
                End If
            Case Else
                MsgBox("FANUC系统比较运算符没有" & mk)
                dataErr = True
        End Select
    End Function 'doComp

End Class
