''' <summary>
''' Normalises the spacing of G-code program text and then checks each word of it. setData fills the
''' keyword, address, operator and G-code lists that every other method reads. doSpace collapses
''' spaces and splits each non-comment line before its address letters, then hands the text through
''' dospace2 to dospace3, which spaces keywords, colons and comparison operators and strips spaces
''' around math operators. CheckPrg splits each line on single spaces and routes each word by its
''' first character to checkG, checkL or checkOther; these report problems with MsgBox and set
''' checkErr.
''' </summary>
Public Class ClsFmtPrg3
    Inherits ClsFmtPrg2
    ''' <summary>
    ''' Space-separated word prefixes set in setData; CheckPrg skips any word that starts with one
    ''' of them and is longer than it, e.g. "CR=5".
    ''' </summary>
    Friend Adress2 As String

    Friend Overrides Sub setData()
        ' Every list here is a single string that callers split on " ", and matches against it are
        ' exact text comparisons.
        keywordStr = "IF GOTOB GOTOF LCYC RET"
        Adress2 = "CHF= RND= CR= LIMS= SF= SPOS="
        funcStr = "SIN COS TAN ATAN SQRT"
        ' Because checkG compares text, "1" and "01" are both listed; a form such as "001" is not
        ' accepted.
        goodG = "0 00 1 01 2 02 3 03 4 04 33 74 75 158 25 26 40 41 42 60 64 9 09 601 602 90 91 94 95 96 97 450 451 71 23"
        ' Codes found here only raise a warning in checkG; checkErr is left as it was.
        cantG = "5 05 17 18 500 53 54 55 56 57 70 22"
        ' checkL accepts a non-numeric linear value when it starts with this mark, optionally
        ' after "-", "[" or "[-".
        vMark = "R"
        LinearStr = "X Z F K R"
        otherStr = "A B C D J L N M O S T P Q H V Y"
        ' Order matters: dospace3 spaces only the first operator in this list that it finds, so
        ' ">=" and "<=" are tried before ">" and "<".
        compStr = "== <> >= <= >  <" '操作符
        mathStr = "+ - * / ="
    End Sub
    '把程序中的空字符处理为一个空白，如果空白在:之后，则处理为没有空白，
    '按行转换为二维数组，程序行内容转为按给定结构组装的形式，
    '检查程序,如没有有效的程序或检查到有错误，在块程序，否则转为一维程序返回
    Public Function doSpace(ByRef fstr As String) As String
        Dim HovCRLF() As String, backfStrCleaned() As String
        Dim backStr As String
        Dim tmpBS As String = ""
        Dim i As Integer, j, nownum, CLPlace As Short
        Dim bssingleqt As Boolean
        '处理空格，重新拼接,把连续的空白变成一个空白
        For i = 0 To fstr.Length - 1
            If fstr.Chars(i) <> " " Then
                tmpBS = tmpBS & fstr.Chars(i)
                bssingleqt = False
            Else
                If Not bssingleqt Then tmpBS = tmpBS & fstr.Chars(i)
                bssingleqt = True
            End If
        Next
        ' fstr is ByRef, so the caller's string is replaced by this collapsed form, which is not
        ' the text that is returned.
        fstr = tmpBS
        HovCRLF = Split(fstr, vbCrLf) '查找"/r/n"
        ReDim backfStrCleaned(UBound(HovCRLF))
        For i = 0 To UBound(HovCRLF)
            ' Blank lines are skipped, so their slot in backfStrCleaned stays Nothing.
            If HovCRLF(i) = "" Then GoTo nextstr
            nownum = 0
            HovCRLF(i) = Trim(HovCRLF(i))
            ' Lines starting with "/", "(" or ";" are kept as they are.
            If Left(HovCRLF(i), 1) = "/" Or Left(HovCRLF(i), 1) = "(" Or Left(HovCRLF(i), 1) = ";" Then
                backfStrCleaned(i) = HovCRLF(i)
            Else
                ' The first two characters are copied unchecked, and the scan starts at the third,
                ' so j-1 always points inside the line.
                backfStrCleaned(i) = Left(HovCRLF(i), 2) & ""
                CLPlace = HovCRLF(i).Length
                For j = 3 To CLPlace
                    ' A space goes in only before an address letter that follows a digit or "]":
                    ' "N20G01X5" becomes "N20 G01 X5", while the letters in "GOTOF" stay together.
                    If Me.isAdress(Mid(HovCRLF(i), j, 1)) Then
                        If Asc(Mid(HovCRLF(i), j - 1, 1)) >= 48 And Asc(Mid(HovCRLF(i), j - 1, 1)) <= 57 Or Mid(HovCRLF(i), j - 1, 1) = "]" Then
                            'A1:L1 加空格变为 A1_:_L1
                            backfStrCleaned(i) = backfStrCleaned(i) & " " & Mid(HovCRLF(i), j, 1)
                        Else
                            'N20G01 加空格变为 N20_G_01
                            backfStrCleaned(i) = backfStrCleaned(i) & Mid(HovCRLF(i), j, 1)
                        End If
                    Else '否则()内加空格变为(20_+_30) []=内加空格 a1[20_+_30] a1[4]=23加空格变为 a1[4]=_23
                        backfStrCleaned(i) = backfStrCleaned(i) & Mid(HovCRLF(i), j, 1)
                    End If
                Next
            End If
nextstr:
        Next
        'eg:A100G1X100.00Z-55.00;
        'eg:'G1 ; 001 0001
        'eg://这句话会被删除
        Dim backStr1 As String = ""
        '注意，此处要在改动的where子程序内更新数组数据
        backStr1 = arr2Str(backfStrCleaned)
        ' The joined lines get their keyword and operator spacing from dospace2.
        backStr1 = dospace2(backStr1)
        backStr = backStr1
        Return backStr
    End Function

    Private Function isAdress(ByRef c As String) As Boolean
        ' Only ASCII upper-case letters (65 to 90) and ";" count, so lower-case text such as
        ' "n20g01" is never split.
        If Asc(c) >= 65 And Asc(c) <= 90 Or c = ";" Then
            isAdress = True
        Else
            isAdress = False
        End If
    End Function

    '对每一行的字符重新组织，以空白隔开，Y_=_87
    '按行为单位进行处理，把每行组分割为若干个小段，每一个逗号作为一个单位
    '比如A=a+b，处理成A_=_a_+_b
    Friend Overrides Function dospace2(ByVal prgTxt As String) As String
        ' Forwards the text unchanged to dospace3.
        Return Me.dospace3(prgTxt)
    End Function

    '此函数从dospace中独立出来
    Friend Overrides Function dospace3(ByVal prgTxt As String) As String
        Dim pgmAryLines() As String '暂时存放源程序的一行,用于函数名和自定义变量名为键的查询
        Dim backStr() As String
        Dim keywordAry() As Object = Split(Me.keywordStr, " ") '保留字符串转换为数组 
        Dim pgmAryWords() As String
        pgmAryLines = Split(prgTxt, vbCrLf)
        ReDim backStr(UBound(pgmAryLines))
        Dim i, col, j As Short
        For i = 0 To UBound(pgmAryLines)
            ' With no ":" col is 0 and Replace changes nothing; otherwise a space is added after
            ' every ":", e.g. "A1:L1" becomes "A1: L1", but not after a label that ends the line.
            col = InStr(pgmAryLines(i), ":")
            If col < Len(pgmAryLines(i)) And Mid(pgmAryLines(i), col + 1, 1) <> " " Then
                pgmAryLines(i) = Replace(pgmAryLines(i), ":", ": ")
            End If
            ' The line is split again for each keyword because earlier replacements change it. A
            ' line of one word, or of two words led by "N", is left alone.
            For j = 0 To UBound(keywordAry)
                pgmAryWords = Split(pgmAryLines(i), " ")
                If UBound(pgmAryWords) = 0 Then 'N100  GOTOF ABC;
                    Exit For
                ElseIf UBound(pgmAryWords) = 1 And Left(pgmAryWords(0), 1) = "N" Then
                    Exit For
                Else
                    ' InStr finds the keyword anywhere, and Replace then changes every
                    ' occurrence. A keyword found right after a letter or "_" is part of a name,
                    ' such as the label MIF1, and is left alone.
                    col = InStr(pgmAryLines(i), keywordAry(j))
                    If col > 1 AndAlso Mid(pgmAryLines(i), col - 1, 1) Like "[A-Z_]" Then col = 0
                    If col > 0 Then
                        If col > 1 Then '如果IF不在开头
                            If Mid(pgmAryLines(i), col - 1, 1) <> " " Then
                                ' Replace changes every occurrence, so once one occurrence needs a
                                ' leading space, all of them get one.
                                pgmAryLines(i) = Replace(pgmAryLines(i), keywordAry(j), " " & keywordAry(j))
                            End If
                        End If
                        col = InStr(pgmAryLines(i), keywordAry(j))
                        ' When the keyword ends the line, the loop exits, and the later keywords
                        ' in the list are not looked at for this line.
                        If col + Len(keywordAry(j)) - 1 = Len(pgmAryLines(i)) Then '如果IF在结尾
                            Exit For
                        End If
                        ' For example, "IFR1==2" becomes "IF R1==2".
                        If Mid(pgmAryLines(i), col + Len(keywordAry(j)), 1) <> " " Then
                            pgmAryLines(i) = Replace(pgmAryLines(i), keywordAry(j), keywordAry(j) & " ")
                        End If
                    End If
                End If
            Next
        Next

        Dim opAry() As String
        ' This pass removes spaces around + - * / and =, e.g. "R1 = 5": the space before "=" goes
        ' first, then the one after, giving "R1=5".
        opAry = Split(Me.mathStr, " ")
        Dim k, l, instrCol, instrfm As Short
        For i = 0 To UBound(pgmAryLines)
            instrCol = 0
            instrfm = 1
            For k = 0 To UBound(opAry)
retk:
                instrCol = InStr(instrfm, pgmAryLines(i), opAry(k))
                If instrCol > 1 Then
                    ' An operator right after ">", "<" or "=" jumps to nextk, which ends the pass
                    ' for the whole line, so ">=", "<=" and "==" are not broken up.
                    If Left(pgmAryLines(i).Substring(instrCol - 2), 1) = ">" Or Left(pgmAryLines(i).Substring(instrCol - 2), 1) = "<" Or Left(pgmAryLines(i).Substring(instrCol - 2), 1) = "=" Then GoTo nextk
                    If Mid(pgmAryLines(i), instrCol - 1, 1) = " " Then
                        '前后均加空格
                        pgmAryLines(i) = Replace(pgmAryLines(i), " " & opAry(k), opAry(k)) '先删除操作符前面空白，下面再加,前后均加空格  CHR(A(20))
                    End If

                    instrCol = InStr(instrfm, pgmAryLines(i), opAry(k))

                    If Mid(pgmAryLines(i), instrCol + Len(opAry(k)), 1) = " " Then
                        pgmAryLines(i) = Replace(pgmAryLines(i), opAry(k) & " ", opAry(k))
                    End If
                    instrfm = instrCol + 1

                    ' Only "=" loops back through retk, searching again after the occurrence just
                    ' handled.
                    If opAry(k) = "=" Then
                        GoTo retk
                    End If
                End If
            Next
nextk:
        Next

        Dim compare() As String
        Dim m, n As Short
        compare = Split(Me.compStr, " ")
        For i = 0 To UBound(pgmAryLines)
            If UBound(keywordAry) = 0 Then Exit For
            If UBound(keywordAry) = 1 And Left(keywordAry(0), 1) = "N" Then Exit For

            ' Lines with "IF" anywhere, even inside a name, get comparison spacing.
            m = InStr(pgmAryLines(i), "IF")
            If m > 0 Then '只有含有If的才有必要执行
                ' Operators are tried in compStr order, and Exit For stops after the first one
                ' found past position 4. For example, "IF R1>=5" gets a space before ">=" and then
                ' one after it, becoming "IF R1 >= 5".
                For n = 0 To UBound(compare)
                    l = InStr(pgmAryLines(i), compare(n))
                    If l > 4 Then
                        If Mid(pgmAryLines(i), l - 1, 1) <> " " Then
                            pgmAryLines(i) = Replace(pgmAryLines(i), compare(n), " " & compare(n)) '先删除操作符前面空白，下面再加,前后均加空格  CHR(A(20))
                        End If

                        l = InStr(pgmAryLines(i), compare(n))
                        If Mid(pgmAryLines(i), l + Len(compare(n)), 1) = " " Then
                            Exit For
                        Else
                            pgmAryLines(i) = Replace(pgmAryLines(i), compare(n), compare(n) & " ")
                            Exit For
                        End If
                    End If
                Next
            End If
        Next

        Dim backStr1 As String
        backStr1 = arr2Str(pgmAryLines) '此处注意要在改动的where子程序内更新数组数据
        Return backStr1
    End Function


    Public Overrides Sub CheckPrg(ByRef fstr As String)
        Dim pgmstrs() As String '暂时存放源程序的一行,用于函数名和自定义变量名为键的查询
        Dim pgmAryWords() As String
        ' fstr is only read here, and problems are reported through MsgBox and checkErr.
        pgmstrs = Split(fstr, vbCrLf)
        Dim j, tmp As Short
        Dim i As Short
        Dim keywordAry() As Object = Split(Me.keywordStr, " ") '保留字符串转换为数组 
        For i = 0 To UBound(pgmstrs)
            If pgmstrs(i) = "" Then
                GoTo nextstr
            ElseIf Left(pgmstrs(i), 1) = "/" Or Left(pgmstrs(i), 1) = ";" Or Left(pgmstrs(i), 1) = "(" Then
                GoTo nextstr
            ElseIf InStr(pgmstrs(i), "%") > 0 Or (InStr(pgmstrs(i), "=") > 0) Then
                GoTo nextstr
            End If
            pgmAryWords = Split(pgmstrs(i), " ")
            ' Short lines are passed over: one word; two words led by "N"; "N" then a word then
            ' one starting with "P"; or a non-"N" word followed by one starting with "P".
            If UBound(pgmAryWords) = 0 Then 'N100  GOTOF ABC;
                GoTo nextstr
            ElseIf UBound(pgmAryWords) = 1 And Left(pgmAryWords(0), 1) = "N" Then
                GoTo nextstr
            ElseIf UBound(pgmAryWords) = 2 AndAlso (Left(pgmAryWords(0), 1) = "N" And Left(pgmAryWords(2), 1) = "P") Then
                GoTo nextstr
            ElseIf UBound(pgmAryWords) = 1 AndAlso (Left(pgmAryWords(0), 1) <> "N" And Left(pgmAryWords(1), 1) = "P") Then
                GoTo nextstr
            End If
            For j = 0 To UBound(pgmAryWords)
                For tmp = 0 To UBound(keywordAry)
                    ' A word that equals a keyword ends checking of the line; the words after it
                    ' are not examined.
                    If pgmAryWords(j) = keywordAry(tmp) Then
                        GoTo nextstr
                    End If
                Next
                '如果是调用子程序名，不必检查
                Dim Adr2Ary() As String
                Dim tmpAdr As String
                Adr2Ary = Split(Me.Adress2, " ")
                For tmp = 0 To UBound(Adr2Ary)
                    ' A word must be longer than the prefix, so a bare "CR=" falls through to the
                    ' address checks.
                    If pgmAryWords(j).Length > Adr2Ary(tmp).Length Then
                        tmpAdr = Left(pgmAryWords(j), Adr2Ary(tmp).Length)
                        If tmpAdr = Adr2Ary(tmp) Then
                            GoTo nextn
                        End If
                    End If
                Next

                If InStr(pgmAryWords(j), ":") > 0 Then
                    '如果含有：，则必然是调用的子程系名
                Else
                    Dim head1 As String
                    head1 = Left(pgmAryWords(j), 1)
                    ' A word starting with ";" begins a comment, so the rest of the line is
                    ' ignored.
                    If head1 = ";" Then
                        GoTo nextstr
                    ElseIf head1 = "G" Then
                        ' Substring(1) drops the address letter. i and j are zero-based and are
                        ' shown as i+1 and j+1 in messages.
                        checkG(pgmAryWords(j).Substring(1), i, j)
                        GoTo nextn
                    End If


                    Dim allInitAry() As Object = Split(Me.LinearStr, " ")
                    For tmp = 0 To UBound(allInitAry)
                        If head1 = allInitAry(tmp) Then
                            ' For "N10 G01 X5": N goes to checkOther with "10", G goes to checkG
                            ' with "01", and X goes to checkL with "5".
                            checkL(pgmAryWords(j).Substring(1), i, j, head1)
                            GoTo nextn
                        End If
                    Next

                    allInitAry = Split(Me.otherStr, " ")
                    For tmp = 0 To UBound(allInitAry)
                        If head1 = allInitAry(tmp) Then
                            checkOther(pgmAryWords(j).Substring(1), i, j, head1)
                            GoTo nextn
                        End If
                    Next
                    ' The first character matched no known address, so this counts as an error.
                    MsgBox("错误！未知代码：第" & (i + 1) & "行，第" & j + 1 & "个字段处：" & head1 & pgmAryWords(j).Substring(1))
                    checkErr = True
                End If
nextn:
            Next
nextstr:
        Next
    End Sub

    Friend Overrides Sub checkG(ByVal gNum As String, ByVal i As Short, ByVal j As Short)

        ' A non-numeric code such as "G1A" is an error before either list is consulted.
        If Not IsNumeric(gNum) Then
            MsgBox("错误：第" & (i + 1) & "行，第" & (j + 1) & "个字段处：G" & gNum)
            checkErr = True
            Exit Sub
        End If
        '检查Ｇ代码，含有不支持的代码显示一个警告，继续运行
        ' 含有不合法的代码，显示错误，退出运行。

        Dim goodAry() As String
        goodAry = Split(Me.goodG, " ")
        Dim k As Short
        ' goodG is searched first, so a code in both lists would pass silently. "G17" only warns,
        ' while "G99" sets checkErr.
        For k = 0 To UBound(goodAry)
            If gNum = goodAry(k) Then
                Exit Sub
            End If
        Next
        Dim cantgAray() As String
        cantgAray = Split(Me.cantG, " ")
        For k = 0 To UBound(cantgAray)
            If gNum = cantgAray(k) Then
                MsgBox("本模拟系统目前不支持:G" & gNum & "，程序可以运行，该指令将被忽略")
                Exit Sub
            End If
        Next
        MsgBox("无效G指令：G" & gNum & "；第" & (i + 1) & "行，第" & (j + 1) & "个字段处")
        checkErr = True
    End Sub 'check G code


    Friend Overrides Sub checkL(ByVal gNum As String, ByVal i As Short, ByVal j As Short, ByVal adr As String)
        ' Numeric values pass at once. Otherwise, "XR1" and "Z-R2" pass, but "XA" is an error.
        If Not IsNumeric(gNum) Then
            If Left(gNum, 1) = Me.vMark Or Left(gNum, 2) = "-" & Me.vMark Or Left(gNum, 2) = "[" & Me.vMark Or Left(gNum, 3) = "[-" & Me.vMark Then
                Exit Sub 'XR0XR1XR-119XR-120
            Else
                MsgBox("错误：第" & (i + 1) & "行，第" & (j + 1) & "个字段处：" & adr & gNum)
                checkErr = True
                Exit Sub
            End If
        End If
    End Sub 'check L code

    Friend Overrides Sub checkOther(ByVal gNum As String, ByVal i As Short, ByVal j As Short, ByVal adr As String)
        ' Only numeric values pass, e.g. "N10" passes but "NX" sets checkErr.
        If Not IsNumeric(gNum) Then
            MsgBox("错误：第" & (i + 1) & "行，第" & (j + 1) & "个字段处：" & adr & gNum)
            checkErr = True
            Exit Sub
        End If
    End Sub 'check other code
    Public Sub New(ByVal prgStr As String)
        ' Passes the program text to the base constructor.
        MyBase.New(prgStr)
    End Sub
End Class
