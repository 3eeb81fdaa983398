''' <summary>
''' Reformats a G-code style program text and then checks each of its words. The constructor stores
''' the raw text in FStr. main() calls setData to fill the space-separated word lists, then runs a
''' pipeline: doSpace collapses spaces and splits words at address letters, dospace2 lowercases
''' keywords and "R" variables, and dospace3 spaces keywords and operators. CheckPrg then checks
''' each word against those lists, showing message boxes and setting checkErr. The pipeline and
''' checks read the lists that setData fills, so setData must run before them; the Overridable
''' members let a subclass swap lists or steps.
''' </summary>
Public Class ClsFmtPrg8

    Public FStr As String
    ''' <summary>
    ''' Set to True by every error that the check routines report; nothing here sets it back to
    ''' False.
    ''' </summary>
    Public checkErr As Boolean
    Friend keywordStr As String
    Friend goodG As String
    Friend cantG As String
    Friend funcStr As String
    Friend LinearStr As String
    Friend otherStr As String
    Friend compStr As String
    Friend mathStr As String
    ''' <summary>
    ''' Variable prefix letter: checkL accepts a non-numeric value only when it starts with this,
    ''' "-" plus this, or "[" plus this.
    ''' </summary>
    Friend vMark As String

    Public Function main() As String
        Call setData()
        ' doSpace takes FStr ByRef, so FStr itself is overwritten with the space-collapsed text
        ' before the later passes run.
        main = doSpace(FStr)
        ' CheckPrg only reads its argument, so the formatted text returned by main is not changed
        ' by the check.
        Call CheckPrg(main)
    End Function

    ''' <summary>
    ''' Lists are compared as whole strings after a split on " ", so "0" and "00" are both listed to
    ''' accept G0 and G00. P is in both LinearStr and otherStr, and CheckPrg tries the linear list
    ''' first, so P words go through checkL.
    ''' </summary>
    Friend Overridable Sub setData()
        keywordStr = "if then else"
        funcStr = "sqr abs sin cos tan"
        goodG = "0 00 1 01 2 02 3 03 4 04 28 30 33 40 41 42 50 51 90 92 94 71 72 75 96 97 98 99"
        cantG = "5 05 32 34 26 74 22 80 31"
        vMark = "r"
        LinearStr = "X U Z W R P E I K"
        otherStr = "L N M S T F P Q H"
        compStr = "< > ="
        mathStr = "+ - * / ="
    End Sub

    ''' <summary>
    ''' Example: "G01X10.5Z-3" keeps "G0", appends "1", and puts a space before X and Z because a
    ''' digit precedes each, giving "G01 X10.5 Z-3" before dospace2 runs.
    ''' </summary>
    Public Function doSpace(ByRef fstr As String) As String
        Dim i1 As Integer
        Dim i2 As Short
        Dim k As Short
        Dim l As Short
        Dim spStr As String = ""
        Dim isSp As Boolean
        Dim rStr As String
        Dim finishList() As String

        ' Runs of spaces shrink to a single space; tabs and other whitespace are left as they are.
        For i1 = 0 To fstr.Length - 1
            If fstr(i1) <> " " Then
                spStr = spStr & fstr(i1)
                isSp = False
            Else
                If Not isSp Then
                    spStr = spStr & fstr(i1)
                End If
                isSp = True
            End If
        Next i1

        fstr = spStr

        ' Only CRLF separates lines; text joined by a bare LF stays on one line.
        Dim strList() As String = Split(fstr, vbCrLf)

        ReDim finishList(UBound(strList))
        For i2 = 0 To UBound(strList)
            ' A skipped empty line leaves its slot Nothing, which arr2Str joins as an empty
            ' string, so the line count is kept.
            If strList(i2) = "" Then
                Continue For
            End If
            k = 0
            Dim wList() As String
            strList(i2) = Trim(strList(i2))
            ' Lines starting with "/", "(" or ";" are copied unchanged apart from trimming.
            If Left(strList(i2), 1) = "/" Or Left(strList(i2), 1) = "(" Or Left(strList(i2), 1) = ";" Then
                finishList(i2) = strList(i2)
            Else
                wList = Split(strList(i2), " ")
                ' The first two characters are copied as-is, and the loop starts at 3, so k - 1
                ' always points to a real character.
                finishList(i2) = Left(strList(i2), 2)
                l = strList(i2).Length
                For k = 3 To l
                    If isAdress(Mid(strList(i2), k, 1)) Then
                        ' A space goes in only after a digit or "]", so a letter that follows a
                        ' space, a sign or another letter is not split off again.
                        If (Asc(Mid(strList(i2), k - 1, 1)) >= 48 And Asc(Mid(strList(i2), k - 1, 1)) <= 57) Or Mid(strList(i2), k - 1, 1) = "]" Then
                            finishList(i2) = finishList(i2) & " " & Mid(strList(i2), k, 1)
                        Else
                            finishList(i2) = finishList(i2) & Mid(strList(i2), k, 1)
                        End If
                    Else
                        finishList(i2) = finishList(i2) & Mid(strList(i2), k, 1)
                    End If
                Next k
            End If
        Next i2

        rStr = ""
        rStr = arr2Str(finishList)
        rStr = dospace2(rStr)
        doSpace = rStr
    End Function

    ''' <summary>
    ''' Joins the lines with CRLF and no trailing separator; a Nothing entry joins as an empty
    ''' string.
    ''' </summary>
    Friend Function arr2Str(ByVal arr() As String) As String
        Dim i2 As Short
        Dim worStr As String
        worStr = ""
        For i2 = 0 To UBound(arr)
            If i2 = 0 Then
                worStr = arr(i2)
            Else
                worStr = worStr & vbCrLf & arr(i2)
            End If
        Next i2

        arr2Str = worStr
    End Function

    ''' <summary>
    ''' Only uppercase ASCII A to Z and ";" count as addresses; callers always pass one character
    ''' taken by Mid.
    ''' </summary>
    Private Function isAdress(ByRef c As String) As Boolean
        If (Asc(c) >= 65 And Asc(c) <= 90) Or c = ";" Then
            isAdress = True
        Else
            isAdress = False
        End If
    End Function

    ''' <summary>
    ''' Example: "IF R1&gt;5 THEN" has its keywords lowercased, and because the line now contains
    ''' "then", every R becomes r, giving "if r1&gt;5 then".
    ''' </summary>
    Friend Overridable Function dospace2(ByVal prgTxt As String) As String
        Dim res As String
        Dim fStr As String
        Dim strList() As String
        Dim finishList() As String
        Dim listC() As Object
        Dim listF() As Object
        Dim j As Short
        Dim i3 As Short
        fStr = keywordStr & " " & funcStr
        listC = Split(keywordStr, " ")
        listF = Split(fStr, " ")
        For j = 0 To UBound(listF)
            ' Replace is case sensitive here and changes every occurrence, including one inside a
            ' longer word.
            prgTxt = Replace(prgTxt, UCase(listF(j)), listF(j))
        Next j

        strList = Split(prgTxt, vbCrLf)
        ReDim finishList(UBound(strList))
        For i3 = 0 To UBound(strList)
            If InStr(strList(i3), "then") > 0 Or InStr(strList(i3), "=") > 0 Then
                strList(i3) = Replace(strList(i3), "R", "r")
            End If
            ' On other lines, an R right after X, Z, U or W is still turned into the variable
            ' mark, so "XR1" becomes "Xr1".
            strList(i3) = Replace(strList(i3), "XR", "Xr")
            strList(i3) = Replace(strList(i3), "ZR", "Zr")
            strList(i3) = Replace(strList(i3), "UR", "Ur")
            strList(i3) = Replace(strList(i3), "WR", "Wr")
        Next i3
        res = arr2Str(strList)

        res = dospace3(res)
        dospace2 = res
    End Function

    ''' <summary>
    ''' Example: "if r1&gt;5then" gains a space before "then" (a digit precedes it), then "r1&gt;5"
    ''' becomes "r1 &gt; 5" in the comparator pass, giving "if r1 &gt; 5 then ".
    ''' </summary>
    Friend Overridable Function dospace3(ByVal prgTxt As String) As String
        Dim strList() As String
        Dim finishList() As String

        Dim listC() As Object

        Dim listM() As String
        Dim listComp() As String
        Dim i3, i4, purePos, pPos, j3, j4, k3, combPos, len8, vlen, mePos As Short

        listC = Split(keywordStr, " ")

        strList = Split(prgTxt, vbCrLf)
        ReDim finishList(UBound(strList))
        For i3 = 0 To UBound(strList)
            For i4 = 0 To UBound(listC)
                ' InStr looks only at the first occurrence, but Replace then changes every
                ' occurrence on the line.
                purePos = InStr(strList(i3), listC(i4))
                If purePos > 0 Then

                    If purePos > 1 Then
                        If Mid(strList(i3), purePos - 1, 1) <> " " Then
                            strList(i3) = Replace(strList(i3), listC(i4), " " & (listC(i4)))
                        End If
                    End If

                    purePos = InStr(strList(i3), listC(i4))
                    ' At the end of the line Mid returns "", which differs from " ", so a trailing
                    ' keyword also gets a space after it.
                    If Mid(strList(i3), purePos + Len(listC(i4)), 1) <> " " Then
                        strList(i3) = Replace(strList(i3), listC(i4), listC(i4) & " ")
                    End If
                End If
            Next i4
        Next i3

        listM = Split(mathStr, " ")
        ' Spaces around + - * / and = are removed, so "r1 = r2 + 3" becomes "r1=r2+3"; an operator
        ' in the first column (combPos 1) leaves the line unchanged.
        For j3 = 0 To UBound(strList)  '+, -,
            For k3 = 0 To UBound(listM)
                combPos = InStr(strList(j3), listM(k3))
                If combPos > 1 Then
                    If Mid(strList(j3), combPos - 1, 1) = " " Then
                        strList(j3) = Replace(strList(j3), " " & listM(k3), listM(k3))
                    End If
                    combPos = InStr(strList(j3), listM(k3))
                    If Mid(strList(j3), combPos + Len(listM(k3)), 1) = " " Then
                        strList(j3) = Replace(strList(j3), listM(k3) & " ", listM(k3))
                    End If
                End If
            Next k3
        Next j3

        listComp = Split(compStr, " ")

        ' "=" is tightened by the math pass above, and then gets spaces again here when it sits
        ' inside an if condition.
        For j3 = 0 To UBound(strList)
            combPos = InStr(strList(j3), "if")
            pPos = InStr(strList(j3), "then")
            If combPos > 0 Then
                For k3 = 0 To UBound(listComp)
                    mePos = InStr(strList(j3), listComp(k3))
                    ' Only comparators after "if " and before "then" get spaces. A line without
                    ' "then" gives pPos = 0, so nothing changes on it. A two-character comparator
                    ' such as "<=" is kept together.
                    If mePos > 4 And mePos < pPos Then

                        If Mid(strList(j3), mePos - 1, 1) <> " " And InStr(compStr, Mid(strList(j3), mePos - 1, 1)) = 0 Then
                            strList(j3) = Replace(strList(j3), listComp(k3), " " & (listComp(k3)))
                        End If

                        mePos = InStr(strList(j3), listComp(k3))
                        If Mid(strList(j3), mePos + Len(listComp(k3)), 1) <> " " And InStr(compStr, Mid(strList(j3), mePos + Len(listComp(k3)), 1)) = 0 Then
                            strList(j3) = Replace(strList(j3), listComp(k3), listComp(k3) & " ")
                        End If
                    End If
                Next k3
            End If
        Next j3

        dospace3 = arr2Str(strList)

    End Function

    ''' <summary>
    ''' Lines that are empty, start with "/", ";" or "(", or contain "%", "if " or "=" are not
    ''' checked. Each other word is routed by its first character, and a ";" word stops the scan of
    ''' that line.
    ''' </summary>
    Public Overridable Sub CheckPrg(ByRef fstr As String)
        Dim i5 As Short
        Dim strList As String() = Split(fstr, vbCrLf)
        For i5 = 0 To UBound(strList)
            If strList(i5) = "" Then
                Continue For
            End If
            If Left(strList(i5), 1) = "/" Or Left(strList(i5), 1) = ";" Or Left(strList(i5), 1) = "(" Then
                Continue For
            End If
            If InStr(strList(i5), "%") <= 0 AndAlso InStr(strList(i5), "if ") <= 0 AndAlso InStr(strList(i5), "=") <= 0 Then

                Dim wscodes As String() = Split(strList(i5), " ")
                ' And binds tighter than Or: single-word lines are skipped, and so are two-word
                ' lines that start with N.
                If UBound(wscodes) = 0 Or UBound(wscodes) = 1 And Left(strList(i5), 1) = "N" Then
                    Continue For
                End If
                Dim j5 As Short
                Dim vStr As String
                For j5 = 0 To UBound(wscodes)
                    vStr = Left(wscodes(j5), 1)
                    If vStr = ";" Then
                        Exit For
                    End If
                    If vStr = "G" Then
                        Call checkG(wscodes(j5).Substring(1), i5, j5)
                    Else
                        Dim lcodes() As Object = Split(LinearStr, " ")
                        Dim k5 As Short
                        Dim ocodes() As Object = Split(otherStr, " ")
                        Dim l5 As Short

                        For k5 = 0 To UBound(lcodes)
                            If vStr = lcodes(k5) Then
                                Call checkL(wscodes(j5).Substring(1), i5, j5, vStr)
                                ' Jumping to NextJ5 skips the unknown-code message once a match is
                                ' found.
                                GoTo NextJ5
                            End If
                        Next k5

                        For l5 = 0 To UBound(ocodes)
                            If vStr = ocodes(l5) Then
                                Call checkOther(wscodes(j5).Substring(1), i5, j5, vStr)
                                GoTo NextJ5
                            End If
                        Next l5
                        ' Reports an unknown address letter, with 1-based line and field numbers.
                        MsgBox("错误！未知代码：第" & i5 + 1 & "行，第" & j5 + 1 & "个字段处：" & vStr & wscodes(j5).Substring(1))
                        checkErr = True
NextJ5:

                    End If
                Next j5
            End If
        Next i5
    End Sub


    ''' <summary>
    ''' Matching is by string, so "1" and "01" both pass, while "1.0" is numeric but appears in
    ''' neither list and is reported as invalid.
    ''' </summary>
    Friend Overridable Sub checkG(ByVal gNum As String, ByVal i As Short, ByVal j As Short)
        Dim i6 As Short
        Dim j6 As Short
        Dim gList, cList As String()

        If Not IsNumeric(gNum) Then
            MsgBox("错误：第" & i + 1 & "行，第" & j + 1 & "个字段处：G" & gNum)
            checkErr = True
        Else
            gList = Split(goodG, " ")
            For i6 = 0 To UBound(gList)
                If gNum = gList(i6) Then
                    Exit Sub
                End If
            Next i6

            cList = Split(cantG, " ")
            For j6 = 0 To UBound(cList)
                If gNum = cList(j6) Then
                    ' Unsupported codes only trigger a notice that the instruction will be
                    ' ignored; checkErr stays unchanged.
                    MsgBox("本模拟系统目前不支持:G" & gNum & "，程序可以运行，该指令将被忽略")
                    Exit Sub
                End If
            Next j6

            MsgBox("无效G指令：G" & gNum & "；第" & i + 1 & "行，第" & j + 1 & "个字段处")
            checkErr = True
        End If

    End Sub

    ''' <summary>
    ''' Accepts numbers such as "10.5" or "-3", and variable forms such as "r2", "-r2" or "[r1+2]".
    ''' </summary>
    Friend Overridable Sub checkL(ByVal gNum As String, ByVal i As Short, ByVal j As Short, ByVal adr As String)
        If Not IsNumeric(gNum) Then
            If Left(gNum, 1) = vMark Or Left(gNum, 2) = "-" & vMark Or Left(gNum, 2) = "[" & vMark Then
                Exit Sub
            End If
            MsgBox("错误：第" & i + 1 & "行，第" & j + 1 & "个字段处：" & adr & gNum)
            checkErr = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike checkL, a variable value such as "r1" is reported as an error here.
    ''' </summary>
    Friend Overridable Sub checkOther(ByVal gNum As String, ByVal i As Short, ByVal j As Short, ByVal adr As String)
        If Not IsNumeric(gNum) Then
            MsgBox("错误：第" & i + 1 & "行，第" & j + 1 & "个字段处：" & adr & gNum)
            checkErr = True
        End If
    End Sub


    ''' <summary>
    ''' Only stores the text; nothing is formatted or checked until main is called.
    ''' </summary>
    Public Sub New(ByVal prgStr As String)
        FStr = prgStr
    End Sub

End Class
