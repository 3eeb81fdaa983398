' Defines the keyword, function, G-code and address tables for one program dialect, tidies spacing
' in program text, and checks each program line field by field. setData fills the shared table
' strings. dospace3 and CheckPrg split those strings on spaces and read them, so they rely on
' setData having run first. CheckPrg hands each field to checkG, checkL or checkOther by its first
' letter. Each check reports a problem in a message box with 1-based line and field numbers and
' sets the inherited checkErr flag.
Option Strict Off
Option Explicit On
Public Class ClsFmtPrg4
    Inherits SimuNCLathe2009.ClsFmtPrg2
    ''' <summary>
    ''' Every table is a space-separated list that other methods split with Split. P and E appear in
    ''' both LinearStr and otherStr, but CheckPrg tries the linear list first, so fields starting
    ''' with P or E always get the linear check.
    ''' </summary>
    Friend Overrides Sub setData()
        '设置程序解释的预定义数据
        keywordStr = "IF GOTO THEN WHILE"
        funcStr = "SIN COS TAN ATAN SQRT"
        ' 50 appears in both goodG and cantG. checkG searches goodG first, so G50 is accepted
        ' without the unsupported warning.
        goodG = "0 00 1 01 2 02 3 03 4 04 28 30 32 40 41 42 50 51 65 70 71 72 73 75 76 90 92 94 96 97 98 99"
        cantG = "17 18 19 20 21 27 34 50 52 53 54 55 56 57 58 59 66 67 74"
        vMark = "#"
        LinearStr = "X U Z W R P E I K #"
        otherStr = "A B C D E J L N M O S T F P Q H V Y"
        compStr = "EQ NE GT GE LT LE"
        mathStr = "+ - * / ="
    End Sub

    ''' <summary>
    ''' Returns True for an uppercase ASCII letter (codes 65–90) or a semicolon, judged by the first
    ''' character of c.
    ''' </summary>
    Private Function isAdress(ByRef c As String) As Boolean
        If (Asc(c) >= 65 And Asc(c) <= 90) Or c = ";" Then
            isAdress = True
        Else
            isAdress = False
        End If
    End Function

    ''' <summary>
    ''' Runs three passes over the CRLF-separated lines: it pads keywords, removes spaces around
    ''' math operators, and pads relational operators after IF or WHILE. The lines are then rejoined
    ''' through arr2Str.
    ''' </summary>
    Friend Overrides Function dospace3(ByVal prgTxt As String) As String
        '整理关键字、数学运算符及关系运算符两边的空格
        Dim preword() As Object, prgstr_array(), newarray(), compsplit() As String
        Dim i, j, posit1, icompare, ifpos, whilepos, ifwhilepos As Short
        preword = Split(keywordStr, " ")
        prgstr_array = Split(prgTxt, vbCrLf)
        ReDim newarray(UBound(prgstr_array))
        For i = 0 To UBound(prgstr_array)
            '/////////////////// 关键字两边加上空格  ///////////////////////
            For j = 0 To UBound(preword)
                ' Only the first keyword in list order that occurs in a line is handled, because
                ' of Exit For. Replace changes every occurrence of it. For example,
                ' "IF[#1GT2]GOTO10" matches IF at position 1 and gets no left space, giving "IF
                ' [#1GT2]GOTO10"; GOTO is left as it is.
                posit1 = InStr(prgstr_array(i), preword(j)) '获取关键字的位置
                If posit1 > 0 Then '如果存在关键字
                    If posit1 > 1 Then
                        If Mid(prgstr_array(i), posit1 - 1, 1) <> " " Then '关键字左边加上空格
                            prgstr_array(i) = Replace(prgstr_array(i), preword(j), " " & preword(j))
                        End If
                    End If
                    posit1 = InStr(prgstr_array(i), preword(j)) '获取关键字的位置
                    ' No right space is added when the keyword ends the line.
                    If posit1 + Len(preword(j)) - 1 <> Len(prgstr_array(i)) Then
                        If Mid(prgstr_array(i), posit1 + Len(preword(j)), 1) <> " " Then
                            prgstr_array(i) = Replace(prgstr_array(i), preword(j), preword(j) & " ") '关键字右边加上空格
                        End If
                    End If
                    Exit For
                End If
            Next
        Next

        '去除数学运算符两边的空格
        Dim matharray() As String
        matharray = Split(mathStr, " ") 'mathStr = "+ - * / ="
        For i = 0 To UBound(prgstr_array)

            For j = 0 To UBound(matharray)
                '去除数学运算符的空格 如    )+#2(-#3+#4
                posit1 = InStr(prgstr_array(i), matharray(j))  '获取数学字符的位置
                ' Only the first occurrence decides, and an operator in column 1 is skipped, but
                ' Replace strips the space from every occurrence. For example, "#1 = #2 + 3"
                ' becomes "#1 = #2+3" on the "+" pass and "#1=#2+3" on the "=" pass.
                If posit1 > 1 Then
                    If Mid(prgstr_array(i), posit1 - 1, 1) = " " Then   ' 单独处理数学字符左侧有空格的情况
                        prgstr_array(i) = Replace(prgstr_array(i), " " & matharray(j), matharray(j))
                    End If
                    posit1 = InStr(prgstr_array(i), matharray(j))  '获取数学字符的位置
                    If Mid(prgstr_array(i), posit1 + Len(matharray(j)), 1) = " " Then   ' 单独处理数学字符右侧有空格的情况
                        prgstr_array(i) = Replace(prgstr_array(i), matharray(j) & " ", matharray(j))
                    End If
                End If
            Next
        Next
        '在IF WHILE语句中的关系运算符左右两边补齐空格，如 IF [#1LE 3]、IF [#1 GE3]改成 IF [#1 LE 3]、IF [#1 GE 3]的情况
        compsplit = Split(compStr, " ") 'EQ NE GT GE LT LE
        For i = 0 To UBound(prgstr_array)
            ifpos = InStr(prgstr_array(i), "IF")
            whilepos = InStr(prgstr_array(i), "WHILE")
            '判断是否存在IF 关键字与 WHILE 关键字
            If ifpos > 0 Then ifwhilepos = ifpos Else ifwhilepos = 0
            ' When a line holds both keywords, the WHILE position wins.
            If whilepos > 0 Then ifwhilepos = whilepos
            If ifwhilepos > 0 Then
                For j = 0 To UBound(compsplit)
                    '获取关系运算符的位置
                    ' The search and the spacing start after the keyword and the character after
                    ' it, so the "LE" inside WHILE is not taken as an operator.
                    icompare = InStr(ifwhilepos + 5, prgstr_array(i), compsplit(j))
                    ' A hit at position 4 or less is ignored, so an operator found too near the
                    ' line start is left alone.
                    If icompare > 4 Then
                        '如果关系运算符左边不是空格，则加上空格
                        If Mid(prgstr_array(i), icompare - 1, 1) <> " " Then
                            ' Replace with a start position returns only the text from that
                            ' position on. Prefixing Left(…, ifwhilepos + 4) rebuilds the full
                            ' line and leaves the keyword untouched. For example, "IF [#1LE3] GOTO
                            ' 10" becomes "IF [#1 LE3] GOTO 10", then "IF [#1 LE 3] GOTO 10" after
                            ' the right-side step below.
                            prgstr_array(i) = Left(prgstr_array(i), ifwhilepos + 4) & Replace(prgstr_array(i), compsplit(j), " " & compsplit(j), ifwhilepos + 5)
                        End If
                        '重新获取关系运算符的字符位置
                        icompare = InStr(ifwhilepos + 5, prgstr_array(i), compsplit(j))
                        '如果关系运算符右边不是空格，则加上空格
                        If Mid(prgstr_array(i), icompare + Len(compsplit(j)), 1) <> " " Then
                            prgstr_array(i) = Left(prgstr_array(i), ifwhilepos + 4) & Replace(prgstr_array(i), compsplit(j), compsplit(j) & " ", ifwhilepos + 5)
                        End If
                    End If
                Next
            End If
        Next

        dospace3 = arr2Str(prgstr_array)
    End Function


#Region "主操作程序"
    ''' <summary>
    ''' Blank lines, lines starting with "/", "O" or "(", and lines containing IF, WHILE, END or
    ''' SQRT are skipped. So are lines holding both "#" and "=", and lines holding "%" or "=". Every
    ''' other line is split on single spaces and each field is checked by its first character.
    ''' </summary>
    Public Overrides Sub CheckPrg(ByRef fstr As String)
        Dim Garray() As String
        Dim adr As String, part As Short '第#个字段处
        Dim Ln() As String, preword() As Object, linearArr(), otherArr() As Object, i, chki, chkj, chkk As Short
        Ln = Split(fstr, vbCrLf)    '以行号把程序分行存入数组Ln()
        preword = Split(keywordStr, " ") 'preword = "IF GOTO THEN WHILE
        For i = 0 To UBound(Ln) '遍历所有代码行

            If Ln(i) = "" Then
                '遇到空行则不用管它
            ElseIf Left(Ln(i), 1) = "/" Or Left(Ln(i), 1) = "O" Then
                '遇到/或O则不用管它
            ElseIf Left(Ln(i), 1) = "/" Or Left(Ln(i), 1) = "(" Then
                '遇到(或/则不用管它
            ElseIf InStr(Ln(i), "IF") <= 0 AndAlso InStr(Ln(i), "WHILE") <= 0 _
                AndAlso InStr(Ln(i), "END") <= 0 AndAlso InStr(Ln(i), "SQRT") <= 0 Then
                '如果代码行中没有IF 或WHILE 或END 或SQRT，才能检查，否则内含的A-Z都被当成未知代码
                If InStr(Ln(i), "#") > 0 And InStr(Ln(i), "=") > 0 Then     '跳过宏程序赋值语句行
                Else '遇到非宏程序赋值语句行则检查

                    If Ln(i) = "" Then
                        '空行无检查意义
                    ElseIf Left(Ln(i), 1) = "/" Or Left(Ln(i), 1) = ";" Or Left(Ln(i), 1) = "(" Then
                        '遇到(或/或;则不用管它
                    ElseIf InStr(Ln(i), "%") <= 0 AndAlso InStr(Ln(i), "=") <= 0 Then
                        Garray = Split(Ln(i), " ")
                        For part = 0 To UBound(Garray)
                            For chki = 0 To UBound(preword)
                                If Garray(part) = preword(chki) Then
                                    ' A field equal to a keyword ends checking of the whole line.
                                    ' For example, "GOTO 10" leaves "10" unchecked.
                                    GoTo 444
                                End If
                            Next

                            adr = Left(Garray(part), 1)
                            Select Case adr
                                Case ";"
                                    ' A field starting with ";" ends the line's check, so
                                    ' everything after it is treated as a comment.
                                    Exit For
                                ' An empty field, from a doubled or trailing space, holds no code.
                                Case ""
                                Case "G"
                                    '检查G代码是否支持 
                                    checkG(Garray(part).Substring(1), i, part)
                                    ' Continue For applies to the innermost enclosing loop, which
                                    ' is the field loop, so the next field is checked.
                                    Continue For
                                Case Else
                                    '检查直线行是否有错误
                                    linearArr = Split(LinearStr, " ")
                                    For chkj = 0 To UBound(linearArr)
                                        If adr = linearArr(chkj) Then
                                            checkL(Garray(part).Substring(1), i, part, adr)
                                            GoTo 333
                                        End If
                                    Next 'chkj 

                                    '检查其他代码是否有错误
                                    otherArr = Split(otherStr, " ")
                                    For chkk = 0 To UBound(otherArr)
                                        If adr = otherArr(chkk) Then
                                            checkOther(Garray(part).Substring(1), i, part, adr)
                                            GoTo 333
                                        End If
                                    Next 'chkk
                                    ' The address letter is in neither list, so the field is
                                    ' reported as unknown code.
                                    MsgBox("错误！未知代码：第" & i + 1 & "行，第" & part + 1 & "个字段处：" & adr & Garray(part).Substring(1))
                                    checkErr = True
                            End Select

333:                    Next 'part
                    End If
                End If
            End If
444:    Next 'i
    End Sub

    ''' <summary>
    ''' A non-numeric value is an error. Numbers are matched as exact strings, so "1" and "01" are
    ''' both listed, while "001" is not. Codes in cantG only raise a warning and leave checkErr
    ''' unset. Any other code is invalid.
    ''' </summary>
    Friend Overrides Sub checkG(ByVal gNum As String, ByVal i As Short, ByVal j As Short)
        Dim gs() As String
        Dim k, m As Short
        If IsNumeric(gNum) = False Then
            MsgBox("错误：" & "第" & i + 1 & "行，第" & j + 1 & "个字段处：" & "G" & gNum)
            checkErr = True
            Exit Sub
        End If


        gs = Split(goodG, " ")
        For k = 0 To UBound(gs)
            If gNum = gs(k) Then
                Exit Sub    '找到正确的G代码，退出
            End If
        Next

        gs = Split(cantG, " ")
        For m = 0 To UBound(gs)
            If gNum = gs(m) Then
                MsgBox("本模拟系统目前不支持:G" & gNum & "，程序可以运行，该指令将被忽略")
                Exit Sub
            End If
        Next

        MsgBox("无效G指令：G" & gNum & "；" & "第" & i + 1 & "行，第" & j + 1 & "个字段处")
        checkErr = True
    End Sub
    '检查直线行是否有错误
    Friend Overrides Sub checkL(ByVal gNum As String, ByVal i As Short, ByVal j As Short, ByVal adr As String)
        ' A numeric value passes. Otherwise the value must start with "#", "-#", "[#" or "[-#";
        ' for example, "X[#1+2]" passes with gNum "[#1+2]".
        If IsNumeric(gNum) = False Then
            '检查是宏程序，允许的格式为：#1、-#1、[#1、[-#1
            If Left(gNum, 1) = vMark Or Left(gNum, 2) = "-" & vMark Or Left(gNum, 2) = "[" & vMark Or Left(gNum, 3) = "[-" & vMark _
                Then
            Else
                MsgBox("错误：" & "第" & i + 1 & "行，第" & j + 1 & "个字段处：" & adr & gNum)
                checkErr = True
            End If
            Exit Sub
        End If

    End Sub

    Friend Overrides Sub checkOther(ByVal gNum As String, ByVal i As Short, ByVal j As Short, ByVal adr As String)
        ' The value after the address must be numeric. For example, "F0.2" passes, while "F#1" on
        ' a line without "=" is reported.
        If IsNumeric(gNum) = False Then
            MsgBox("错误：" & "第" & i + 1 & "行，第" & j + 1 & "个字段处：" & adr & gNum)
            checkErr = True
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Passes the program text straight to the base constructor.
    ''' </summary>
    Public Sub New(ByVal prgStr As String)
        MyBase.New(prgStr)
    End Sub

End Class
