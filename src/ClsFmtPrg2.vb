''' <summary>
''' Prepares and checks the text of a G-code style part program. setData fills the keyword, G-code,
''' address-letter and operator lists that every other method here reads, so it has to run before
''' them. doSpace cuts runs of spaces down to one and puts a space before each address letter that
''' follows a digit or "]". It then passes the rebuilt text through dospace2 to dospace3, which
''' spaces out keywords, removes spaces around arithmetic operators and spaces out comparison
''' operators. CheckPrg splits each line into space-separated words and sends each word, by its
''' first letter, to checkG, checkL or checkOther; these show a message box and set checkErr on a
''' bad word.
''' </summary>
Public Class ClsFmtPrg2
    Inherits ClsFmtPrg8

    ''' <summary>
    ''' Each list is one space-separated string that the other methods Split on " ". "P" is in both
    ''' LinearStr and otherStr, but CheckPrg searches LinearStr first, so P words go to checkL.
    ''' </summary>
    Friend Overrides Sub setData()
        keywordStr = "ENDIF IF ELSE WHILE ENDW"
        funcStr = "SIN COS TAN ATAN SQRT"
        goodG = "0 00 1 01 2 02 3 03 4 04 28 29 32 40 41 42 50 51 71 72 73 76 80 81 82 90 91 92 94 95 96 97"
        cantG = "10 20 21 34 53 74 75 54 55 56 57 58 59"
        vMark = "#"
        LinearStr = "X U Z W R P E I K #" '向量字母
        otherStr = "A B C D J L N M O S T F P Q H V Y" '非向量字母
        compStr = "EQ NE GT GE LT LE" '比较运算符
        mathStr = "+ - * / ="
    End Sub

    ''' <summary>
    ''' Works in two passes over fstr, which is ByRef and is left holding the space-collapsed text.
    ''' The returned text also has spaces inserted between words and has been through dospace2.
    ''' </summary>
    Public Function doSpace(ByRef fstr As String) As String
        ''目标：字母紧接数，变量前面插入空格
        ''加入了数字后面的IF前加一空格的功能01/6/16
        '增加处理  [#100];01/9/7
        Dim i, l, CountKey As Short
        Dim tempStr As String
        Dim tempStr2 As String
        Dim instrL, s As Short
        Dim charLEDIT As Boolean
        Dim pString As String
        Dim strline() As String
        Dim adrStr() As String
        Dim needSpace As Boolean
        Dim strADR As String
        Dim j, k, m As Short
        Dim n As Short

        charLEDIT = False
        pString = ""

        s = 0

        ' Keeps only the first space of each run, so "G01   X5" becomes "G01 X5"; charLEDIT
        ' records that the previous character was a space.
        For i = s To fstr.Length - 1
            If fstr(i) <> " " Then
                pString = pString & fstr(i)
                charLEDIT = False
            Else
                If Not charLEDIT Then pString = pString & fstr(i)
                charLEDIT = True
            End If
        Next i

        fstr = pString
        ''------------------------------------------------------------
        I = 0
        ' Each CRLF-separated line is rebuilt into the matching slot of adrStr.
        strline = Split(fstr, vbCrLf)
        ReDim adrStr(UBound(strline))
        For I = l To UBound(strline)
            If strline(I) = "" Then
                GoTo naxt
            Else
                k = 0
                strline(I) = Trim(strline(I))
                ' Lines starting with "/", "(" or ";" are copied unchanged after trimming, so
                ' comment text gets no spaces inserted.
                If Left(strline(I), 1) = "/" Or Left(strline(I), 1) = "(" Or Left(strline(I), 1) = ";" Then '空行、注释行
                    adrStr(I) = strline(I)
                Else
                    ' The first two characters are copied without checks because the scan looks
                    ' one character back, starting from the third character.
                    adrStr(I) = Left(strline(I), 2)
                    For J = 3 To strline(I).Length
                        If Me.isAdress(Mid(strline(I), J, 1)) Then
                            ' A space goes in only when the letter follows a digit or "]". For
                            ' example "G01X5.0Y[#1]F100" becomes "G01 X5.0 Y[#1] F100", and
                            ' "N10IF" becomes "N10 IF".
                            If Asc(Mid(strline(I), J - 1, 1)) >= Asc("0") And Asc(Mid(strline(I), J - 1, 1)) <= Asc("9") Or Mid(strline(I), J - 1, 1) = "]" Then
                                adrStr(I) = adrStr(I) & " " & Mid(strline(I), J, 1)
                            Else
                                adrStr(I) = adrStr(I) & Mid(strline(I), J, 1)
                            End If
                        Else
                            adrStr(I) = adrStr(I) & Mid(strline(I), J, 1)
                        End If
                    Next J
                End If
            End If
naxt:
        Next I

        tempStr = ""
        tempStr = arr2Str(adrStr)
        tempStr = dospace2(tempStr)
        ''-----------------------------------------------------------------------

        doSpace = tempStr
    End Function
    ''' <summary>
    ''' True only for the uppercase letters A to Z and for ";". doSpace passes one character at a
    ''' time.
    ''' </summary>
    Private Function isAdress(ByRef c As String) As Boolean
        If Asc(c) >= Asc("A") And Asc(c) <= Asc("Z") Or c = ";" Then
            isAdress = True
        Else
            isAdress = False
        End If
    End Function

    ''' <summary>
    ''' All spacing work happens in dospace3.
    ''' </summary>
    Friend Overrides Function dospace2(ByVal prgTxt As String) As String
        ''目标：为使语法正确，要处理关键字、运算符、比较运算符前后的空格情况
        dospace2 = dospace3(prgTxt)
    End Function
    ''' <summary>
    ''' Three passes run in order over every line: keywords, then arithmetic operators, then
    ''' comparison operators. Later passes see the text that the earlier ones produced.
    ''' </summary>
    Friend Overrides Function dospace3(ByVal prgTxt As String) As String
        '在关键字、运算符、比较运算符的前后插入空格，以便于分析运行。
        Dim keyword() As Object, strline() As String, compare() As String
        Dim math() As String
        Dim adrStr() As String
        Dim l As Short, i, InstrA, CountKey, CountLine, j As Short
        Dim InstrL As Short
        Dim m, n As Short

        keyword = Split(keywordStr, " ") '关键字
        strline = Split(prgTxt, vbCrLf) '获得程序每一行
        ReDim adrStr(UBound(strline))

        For i = 0 To UBound(strline) '对所有行
            ' Keywords are tried in list order, and the first one found is the only one handled on
            ' that line (GoTo naL). So "ENDIF" is handled as ENDIF and not again as the IF inside
            ' it.
            For l = 0 To UBound(keyword) '循环所有关键字
                InstrA = InStr(strline(i), CStr(keyword(l))) '在关键字之前加空格,关键字前加空格
                If InstrA > 0 Then
                    ' A keyword at the very start of a line gets no leading space. Replace changes
                    ' every occurrence in the line, not just the first one found.
                    If InstrA > 1 Then
                        If Mid(strline(i), InstrA - 1, 1) = " " Then GoTo novbSpace
                        strline(i) = Replace(strline(i), CStr(keyword(l)), " " & keyword(l))
novbSpace:
                        ''01/6/16加入了数字后面的IF前加一空格的功能01/6/16
                    End If
                    ''01/6/16修改处理关键字之后少一空格
                    ''如果关键字后有数字（注释行出错）
                    ''处理关键字IF、GOTO123等你的情况
                    InstrA = InStr(strline(i), CStr(keyword(l)))
                    ' No trailing space is added when the keyword ends the line or is already
                    ' followed by a space. For example "IF[#1GT2]GOTO5" becomes "IF [#1GT2]GOTO5".
                    If InstrA + Len(keyword(l)) - 1 = Len(strline(i)) OrElse Mid(strline(i), InstrA + Len(keyword(l)), 1) = " " Then '最后一个是关键字
                        GoTo naL
                    End If
                    strline(i) = Replace(strline(i), CStr(keyword(l)), keyword(l) & " ")
                    GoTo naL
                End If
            Next l
naL:
        Next i

        math = Split(mathStr, " ")
        For i = 0 To UBound(strline) '循环所有行
            For j = 0 To UBound(math) '循环所有数学运算符号
                ' Each operator is looked up only at its first occurrence, and only when that is
                ' not the first character. One space is removed before and one after every
                ' occurrence, so "#1 = #2 + 3" becomes "#1=#2+3".
                InstrA = InStr(strline(i), math(j))
                If InstrA > 1 Then
                    If Mid(strline(i), InstrA - 1, 1) = " " Then strline(i) = Replace(strline(i), " " & math(j), math(j))
                    InstrA = InStr(strline(i), math(j))
                    If Mid(strline(i), InstrA + Len(math(j)), 1) = " " Then strline(i) = Replace(strline(i), math(j) & " ", math(j))
                End If
            Next j
        Next i

        compare = Split(compStr, " ")
        For i = 0 To UBound(strline)
            ' m and n are 1-based InStr positions; zero means the word is absent. A line holding
            ' both IF and WHILE goes through both blocks.
            m = InStr(strline(i), "IF")
            n = InStr(strline(i), "WHILE")
            If m > 0 Then '如果条件语句，处理比较运算符的空格
                For j = 0 To UBound(compare)
                    InstrA = InStr(strline(i), compare(j)) 'InstrA是比较符号位置
                    ' A position above 4 is needed before a comparison operator is spaced. A match
                    ' on each side adds one space to all occurrences, so "IF [#1GT2]" becomes "IF
                    ' [#1 GT 2]".
                    If InstrA > 4 Then
                        If Mid(strline(i), InstrA - 1, 1) <> " " Then
                            strline(i) = Replace(strline(i), compare(j), " " & compare(j))
                        End If
                        InstrA = InStr(strline(i), compare(j))
                        If Mid(strline(i), InstrA + Len(compare(j)), 1) <> " " Then
                            strline(i) = Replace(strline(i), compare(j), compare(j) & " ")
                        End If
                    End If
                Next j
            End If

            If n > 0 Then
                Dim str1 As String
                ' The 0-based index n+5 skips "WHILE" and the one character after it. Adding n+5
                ' to a position in str1 converts it back to a 1-based position in the full line.
                str1 = strline(i).Substring(n + 5)

                For j = 0 To UBound(compare)
                    InstrA = InStr(str1, compare(j))
                    If InstrA > 0 Then
                        InstrA = InstrA + n + 5
                    End If
                    If InstrA > 1 Then
                        ' Only the text after WHILE is replaced, so the "LE" inside WHILE stays.
                        If Mid(strline(i), InstrA - 1, 1) <> " " Then
                            ' For "WHILE [#1LT5] DO1", n=1 and LT sits at 10 with "1" before it,
                            ' so the line becomes "WHILE [#1 LT5] DO1" and then, on the second
                            ' check, "WHILE [#1 LT 5] DO1".
                            strline(i) = Left(strline(i), n + 4) & Replace(strline(i), compare(j), " " & compare(j), n + 5)
                        End If
                        str1 = strline(i).Substring(n + 5)
                        InstrA = InStr(str1, compare(j))
                        If Mid(strline(i), InstrA + n + 5 + Len(compare(j)), 1) <> " " Then
                            ' Replace with a start position returns only the text from that
                            ' position on, so the text up to and including WHILE is put back.
                            strline(i) = Left(strline(i), n + 4) & Replace(strline(i), compare(j), compare(j) & " ", n + 5)
                        End If
                    End If
                Next j
            End If

        Next i
        dospace3 = arr2Str(strline)
    End Function

    Public Overrides Sub CheckPrg(ByRef fstr As String)
        Dim arrPrgCnt() As String
        Dim keyword() As Object, keywordStr2() As String
        Dim i, l As Short
        Dim dtc() As Object, strChar As String
        Dim j, k, m As Short

        ' Line indexes count blank and comment lines too, so the i+1 in each message is the line's
        ' number in the text.
        arrPrgCnt = Split(fstr, vbCrLf) '获得程序每一行
        keyword = Split(keywordStr) '关键字
        For i = 0 To UBound(arrPrgCnt)
            ' Empty lines, comment lines, lines containing "%" and lines containing "=" are not
            ' checked at all.
            If arrPrgCnt(i) = "" Then
            ElseIf Left(arrPrgCnt(i), 1) = "/" Or Left(arrPrgCnt(i), 1) = ";" Or Left(arrPrgCnt(i), 1) = "(" Then '空行、注释行
            ElseIf InStr(arrPrgCnt(i), "%") > 0 Then '用户宏指令i
            ElseIf InStr(arrPrgCnt(i), "=") > 0 Then
            Else
                ' Words are found only by single spaces, so this relies on the spacing that
                ' doSpace produces.
                keywordStr2 = Split(arrPrgCnt(i), " ")
                For j = 0 To UBound(keywordStr2)
                    For k = 0 To UBound(keyword)
                        ' Once a word matches a keyword such as IF or WHILE, the rest of that line
                        ' is skipped, so the condition text after it is never checked.
                        If keywordStr2(j) = keyword(k) Then GoTo nextLine
                    Next k

                    strChar = Left(keywordStr2(j), 1)
                    ' A word starting with ";" ends checking for the rest of the line.
                    If strChar = ";" Then '行号开头，行结尾
                        Exit For
                    ElseIf strChar = "G" Then 'G
                        Call checkG(keywordStr2(j).Substring(1), i, j)
                    Else
                        '坐标直线
                        dtc = Split(LinearStr, " ")
                        ' checkL and checkOther get the word without its first letter and use that
                        ' letter again in their messages.
                        For m = 0 To UBound(dtc)
                            If strChar = dtc(m) Then
                                Call checkL(keywordStr2(j).Substring(1), i, j, strChar)
                                GoTo nextOne
                            End If
                        Next m
                        '非坐标直线
                        dtc = Split(otherStr, " ")
                        For m = 0 To UBound(dtc)
                            If strChar = dtc(m) Then
                                Call checkOther(keywordStr2(j).Substring(1), i, j, strChar)
                                GoTo nextOne
                            End If
                        Next m
                        ' A first letter found in no list is an unknown code. The message gives
                        ' the 1-based line and word numbers.
                        MsgBox("错误！未知代码：第" & CStr(i + 1) & "行，第" & CStr(j + 1) & "个字段处：" & strChar & keywordStr2(j).Substring(1))
                        checkErr = True
nextOne:
                    End If
                Next j
            End If
nextLine:
        Next i
    End Sub

    Friend Overrides Sub checkG(ByVal gNum As String, ByVal i As Short, ByVal j As Short)
        Dim ggood() As String, ggood2() As String
        Dim goodG As Short, cantG As Short

        ' The rest of a G word has to be numeric before it is compared with any list.
        If Not IsNumeric(gNum) Then
            MsgBox("错误：第" & CStr(i + 1) & "行，第" & CStr(j + 1) & "个字段处：G" & gNum)
            checkErr = True
            Exit Sub
        End If

        ' The local goodG and cantG loop counters hide the fields of the same name, hence Me.goodG
        ' and Me.cantG.
        ggood = Split(Me.goodG, " ") '有效的G指令
        For goodG = 0 To UBound(ggood)
            ' The test is a string comparison, so "01" and "1" both pass because both are listed,
            ' but "1.0" matches neither list.
            If gNum = ggood(CInt(goodG)) Then Exit Sub
        Next goodG
        '无效的G指令
        ggood2 = Split(Me.cantG, " ")
        For cantG = 0 To UBound(ggood2)
            ' An unsupported G code only gives a warning and does not set checkErr.
            If gNum = ggood2(CInt(cantG)) Then
                MsgBox("本模拟系统目前不支持:G" & gNum & "，程序可以运行，该指令将被忽略")
                Exit Sub
            End If
        Next cantG

        ' Numeric G codes that are in neither list are errors.
        MsgBox("无效G指令：G" & gNum & "；第" & CStr(i + 1) & "行，第" & CStr(j + 1) & "个字段处")
        checkErr = True

    End Sub

    Friend Overrides Sub checkL(ByVal gNum As String, ByVal i As Short, ByVal j As Short, ByVal adr As String)
        Dim ggood() As String, ggood2() As String
        Dim goodG As Short, cantG As Short

        ' A value that is not numeric is still accepted when it is a variable reference starting
        ' with "#", "-#", "[#" or "[-#", for example X[#1] or Z-#2.
        If Not IsNumeric(gNum) Then
            'check vMark
            If Left(gNum, 1) = vMark Or Left(gNum, 2) = "-" & vMark Or Left(gNum, 2) = "[" & vMark Or Left(gNum, 3) = "[-" & vMark Then

            Else
                MsgBox("错误：第" & CStr(i + 1) & "行，第" & CStr(j + 1) & "个字段处：" & adr & gNum)
                checkErr = True
            End If
        End If
    End Sub
    Friend Overrides Sub checkOther(ByVal gNum As String, ByVal i As Short, ByVal j As Short, ByVal adr As String)
        Dim ggood() As String, ggood2() As String
        Dim goodG As Short, cantG As Short

        ' Letters outside LinearStr accept only numeric values; variable references are reported
        ' as errors here.
        If Not IsNumeric(gNum) Then
            MsgBox("错误：第" & CStr(i + 1) & "行，第" & CStr(j + 1) & "个字段处：" & adr & gNum)
            checkErr = True
        End If
    End Sub

    ''' <summary>
    ''' The program text goes straight to the base class constructor.
    ''' </summary>
    Public Sub New(ByVal prgStr As String)
        MyBase.New(prgStr)
    End Sub

End Class
