''' <summary>
''' Holds the word lists for one NC lathe program format and checks program text against them, word
''' by word. setData fills the inherited fields: keywords, functions, allowed and disallowed G
''' numbers, the variable mark, address-letter groups and operators. CheckPrg splits the text into
''' lines and skips blank lines, lines starting with /, O, ( or ;, and lines that look like macro,
''' assignment or % lines. It then sends each space-separated word by its first letter to checkG,
''' checkL or checkOther. Unknown letters raise a message box and set checkErr.
''' </summary>
Public Class ClsFmtPrg0
    Inherits SimuNCLathe2009.ClsFmtPrg8

    Public Sub New(ByVal prgStr As String)
        MyBase.New(prgStr)
    End Sub


    Friend Overrides Sub setData()
        keywordStr = "IF GOTO THEN WHILE"
        funcStr = "SIN COS TAN ATAN SQRT"
        ' Both one- and two-digit spellings, such as 1 and 01, are listed so either written form
        ' matches.
        goodG = "0 00 1 01 2 02 3 03 4 04 28 30 32 40 41 42 50 65 90 92 94 70 71 72 73 75 76 96 97 98 99"
        cantG = "33 34 26 74"
        vMark = "#"
        ' D, F, J, L, P and Q are also in otherStr; CheckPrg tries LinearStr first, so those
        ' letters reach checkL.
        LinearStr = "X U Z W R P Q F I J K L D"
        otherStr = "A B C D E J L N M O S T F P Q H V Y"
        compStr = "EQ NE GT GE LT LE"
        mathStr = "+ - * / ="
    End Sub

    ''' <summary>
    ''' Returns the text unchanged in place of the inherited version.
    ''' </summary>
    Friend Overrides Function dospace2(ByVal prgTxt As String) As String
        Return prgTxt


    End Function

    ''' <summary>
    ''' fstr is ByRef but only read; results come out through message boxes and checkErr.
    ''' </summary>
    Public Overrides Sub CheckPrg(ByRef fstr As String)
        Dim tempStr() As String
        Dim c1 As String
        Dim keyWords() As Object = Split(keywordStr, " ")
        Dim ss1() As String
        Dim i, cc, ll As Int16
        Dim l As Int16
        Dim ff() As Object

        tempStr = Split(fstr, vbCrLf)
       
        For l = 0 To UBound(tempStr)
            If tempStr(l) = "" Then Continue For
            If Left(tempStr(l), 1) = "/" Or Left(tempStr(l), 1) = "O" Then Continue For
            If Left(tempStr(l), 1) = "/" Or Left(tempStr(l), 1) = "(" Then Continue For

            ' InStr is a substring test, so END inside any longer word also skips the whole line.
            If InStr(tempStr(l), "IF") > 0 Or InStr(tempStr(l), "WHILE") > 0 Or InStr(tempStr(l), "END") > 0 Or InStr(tempStr(l), "SQRT") > 0 Then

            Else
                If InStr(tempStr(l), "#") > 0 And InStr(tempStr(l), "=") > 0 Then

                Else
                    If tempStr(l) = "" Then Continue For
                    If Left(tempStr(l), 1) = "/" Or Left(tempStr(l), 1) = ";" Or Left(tempStr(l), 1) = "(" Then Continue For
                    If InStr(tempStr(l), "%") > 0 Or InStr(tempStr(l), "=") > 0 Then

                    Else
                        ss1 = Split(tempStr(l))
                        For i = 0 To UBound(ss1)
                            For cc = 0 To UBound(keyWords)
                                ' A word equal to a keyword such as GOTO abandons the rest of the
                                ' line.
                                If ss1(i) = keyWords(cc) Then GoTo getname2
                            Next
                            c1 = Left(ss1(i), 1)
                            ' Anything after a word starting with ; is ignored.
                            If c1 = ";" Then
                                Exit For
                            ElseIf c1 = "G" Then
                                ' The letter is stripped, so G01 passes "01", with 0-based line
                                ' and word indexes.
                                checkG(ss1(i).Substring(1), l, i)
                            Else
                                ff = Split(LinearStr)
                                For ll = 0 To UBound(ff)
                                    If c1 = ff(ll) Then
                                        checkL(ss1(i).Substring(1), l, i, c1)
                                        GoTo getname
                                    End If
                                Next ll
                                ff = Split(otherStr)
                                For ll = 0 To UBound(ff)
                                    If c1 = ff(ll) Then
                                        checkOther(ss1(i).Substring(1), l, i, c1)
                                        GoTo getname
                                    End If
                                Next
                                MsgBox("错误！未知代码：第" & (l + 1) & "行，第" & (i + 1) & "个字段处：" & c1 & ss1(i).Substring(1))
                                checkErr = True

                            End If

' getname moves to the next word, while getname2 below moves to the next line.
getname:
                        Next
                        
                    End If
                End If

            End If
getname2:

        Next

    End Sub

End Class
