''' <summary>
''' Evaluates a text expression of numbers, variables, + - * /, square brackets and SIN, COS, TAN,
''' ATAN and SQRT, and leaves the value in result. calMain spaces the text with addSpace, splits it
''' into tokens and replaces variable tokens with hzV values. It then evaluates a flat list with
''' calN1_in, or passes bracketed input to calN0, which collapses innermost brackets one pair at a
''' time. calN1_in applies functions, then * and / through MDcal, then + and - through AddCal_in,
''' leaving the value in token 0. Errors are shown by MsgBox, and asmd and Fnct also set eR.
''' </summary>
Friend Class myCal
    Public strFamular As String '计算式

    Private strFml() As String  '拆开的计算式
    Public result As Double
    Private haveGH As Boolean   '[]
    ''' <summary>
    ''' The running left operand is shared by MDcal and AddCal_in; only calMain resets it to 0.
    ''' </summary>
    Private calA As Double
    Private calB As Double
    ''' <summary>
    ''' AddCal_in reads this array; calN1_in points it at the token list it is reducing before
    ''' summing.
    ''' </summary>
    Private strFmlM1() As String
    Private eR As Boolean   '计算过程中有错误

    Public Sub calMain()
        ' Unless Log is set nothing is evaluated: Esp is raised and result keeps its previous
        ' value.
        If Log = False Then
            MsgBox("guest用户使用宏程序表达式功能受限制，请向作者免费索取口令！") : Esp = True : Exit Sub
        End If


        addSpace()  '增加空格
        Dim I As Short, uI As Short
        Dim Str As String
        Dim N As Short
        calA = 0

        strFml = Split(strFamular, " ")  '把计算式拆成单元数组
        uI = UBound(strFml)


        ' A token such as #3 becomes the text of hzV(3), and -#3 becomes the text of -hzV(3); the
        ' text after the prefix must convert with CInt.
        For I = 0 To uI '把变量转换成数
            '去掉 # 号，变量数值化
            If StrComp(strFml(I)(0), "#") = 0 Then
                N = CInt(Right(strFml(I), (strFml(I).Length - 1)))  '变量序号
                strFml(I) = CStr(hzV(N))
            End If
            '-#和- #处理，负数的情况
            ' The negated value is written, so a negative variable gives a plain number, not "--".
            If StrComp(Left(strFml(I), 2), "-#") = 0 Then
                N = CInt(Right(strFml(I), (strFml(I).Length - 2)))  '变量序号
                strFml(I) = CStr(-hzV(N))
            End If
            If StrComp(Left(strFml(I), 3), "- #") = 0 Then
                N = CInt(Right(strFml(I), (strFml(I).Length - 3)))  '变量序号
                strFml(I) = CStr(-hzV(N))
            End If

            ' When ncType is 3, R-prefixed tokens are read as variables in the same way as #
            ' tokens.
            If ncType = 3 Then
                If StrComp(strFml(I)(0), "R") = 0 Then
                    N = CInt(Right(strFml(I), (strFml(I).Length - 1)))  '变量序号
                    strFml(I) = CStr(hzV(N))
                End If
                '-R和- R处理，负数的情况
                If StrComp(Left(strFml(I), 2), "-R") = 0 Then
                    N = CInt(Right(strFml(I), (strFml(I).Length - 2)))  '变量序号
                    strFml(I) = CStr(-hzV(N))
                End If
                If StrComp(Left(strFml(I), 3), "- R") = 0 Then
                    N = CInt(Right(strFml(I), (strFml(I).Length - 3)))  '变量序号
                    strFml(I) = CStr(-hzV(N))
                End If
            End If


        Next

        ' haveGH ends True as soon as one bracket token is found, otherwise False; round brackets
        ' count only when ncType is 3.
        For Each Str In strFml
            If StrComp(Str, "[") = 0 Or StrComp(Str, "]") = 0 Then haveGH = True : Exit For
            haveGH = False
            If ncType = 3 Then '车床可以使用（）
                If StrComp(Str, "(") = 0 Or StrComp(Str, ")") = 0 Then haveGH = True : Exit For
                haveGH = False
            End If

        Next
        If Not haveGH Then

            calN1_in(strFml)

            ' calN1_in leaves the value of the whole list in token 0.
            result = CDbl(strFml(0))
        Else
            calN0() '计算式开始 有[]括号的情况
        End If


    End Sub

    Private Sub calN0() '括号类计算式开始

        Dim I As Short, J As Short, n1 As Short, n2 As Short
        Dim K() As String
        Dim bl As Boolean, bR As Boolean

        ' Each pass takes the last opening bracket before the first closing one, a pair that holds
        ' no other bracket. It evaluates the tokens between them, writes the value where the
        ' opening bracket was and blanks everything up to the closing bracket. Example: 2 * [ 1 +
        ' [ 3 * 4 ] ] becomes 2 * [ 1 + 12 ], then 2 * 13. The loop ends on the first pass with no
        ' closing bracket, since n2 then stays 0.
        Do

            n1 = 0 : n2 = 0

            bl = False : bR = False
            For I = 0 To UBound(strFml)
                If StrComp(strFml(I), "[") = 0 Or StrComp(strFml(I), "(") = 0 Then n1 = I : bl = True
                If StrComp(strFml(I), "]") = 0 Or StrComp(strFml(I), ")") = 0 Then
                    n2 = I : bR = True
                    If n1 >= n2 Then Exit For

                    ReDim K(n2 - n1 - 2)
                    For J = n1 + 1 To n2 - 1
                        K(J - n1 - 1) = strFml(J)
                    Next
                    calN1_in(K)
                    strFml(n1) = K(0)
                    For J = n1 + 1 To n2
                        strFml(J) = ""
                    Next
                    Exit For
                End If

            Next


            ' When a pass finds only one kind of bracket, evaluation stops with a message and
            ' result is not updated.
            If bl And Not bR Or Not bl And bR Then MsgBox("计算式错误：括号不成对！") : Exit Sub

        Loop Until n2 <= n1

        calN1_in(strFml)
        result = CDbl(strFml(0))

    End Sub

    ''' <summary>
    ''' Applies * and / left to right across the slice. The first number's slot is blanked. After
    ''' each operation the running value is written back to that slot, and the operator and right
    ''' operand are blanked, so 2 * 3 / 4 ends as 1.5 followed by blanks. The operator must be the
    ''' token right before its right operand.
    ''' </summary>
    Public Sub MDcal(ByRef fml() As String) '无[]四则运算

        Dim I As Short, n1 As Short
        Dim B As Boolean, str As String, calType As String

        For I = 0 To UBound(fml)

            str = fml(I)

            If IsNumeric(fml(I)) Then

                If Not B Then   '第一个数字
                    calA = CDbl(str) : B = True : fml(I) = "" : n1 = I
                Else     '第二个数字
                    calB = CDbl(str)
                    If StrComp(calType, "*") = 0 Or StrComp(calType, "/") = 0 Then
                        calA = asmd(calA, calB, calType)
                        ' A failed division stops the loop, leaving the slice partly reduced.
                        If eR Then Exit Sub
                        fml(I) = "" : fml(I - 1) = "" : fml(n1) = CStr(calA)
                        B = True

                    End If

                End If
            Else '非数字
                If StrComp(str, "*") = 0 Or StrComp(str, "/") = 0 Then
                    calType = str
                End If
            End If

        Next


    End Sub

    ''' <summary>
    ''' Dividing by zero or passing a symbol other than + - * / shows a message, sets eR and returns
    ''' 0.
    ''' </summary>
    Public Function asmd(ByVal x1 As Double, ByVal x2 As Double, ByVal mk As String) As Double
        Select Case mk
            Case "+"
                asmd = x1 + x2
            Case "-"
                asmd = x1 - x2
            Case "*"
                asmd = x1 * x2
            Case "/"
                If x2 = 0 Then MsgBox("除数不得为0！") : eR = True : Exit Function
                asmd = x1 / x2
            Case Else
                MsgBox("这不是四则运算！") : eR = True : Exit Function

        End Select
    End Function

    Private Sub calN1_in(ByRef strFmlM() As String)
        Dim I As Short, n1 As Short, n2 As Short, i2 As Short
        Dim B As Boolean, strsh() As String

        ' Each function name takes the next token as its argument; the value replaces the name and
        ' the argument token is blanked. The argument must therefore already be one number, and
        ' calN0 reduces a bracketed argument to one number first.
        For I = 0 To UBound(strFmlM)
            If StrComp(strFmlM(I), "SIN") = 0 Or StrComp(strFmlM(I), "COS") = 0 Or _
               StrComp(strFmlM(I), "TAN") = 0 Or StrComp(strFmlM(I), "ATAN") = 0 Or StrComp(strFmlM(I), "SQRT") = 0 Then
                strFmlM(I) = CStr(Fnct(strFmlM(I), strFmlM(I + 1))) : strFmlM(I + 1) = ""

            End If

        Next

        ' n1 follows the latest number until a * or / appears. That product group, from n1 up to
        ' the token before the next + or - or to the end, is then reduced in place by MDcal.
        ' Example: 1 + 2 * 3 sends 2 * 3 and leaves 1 + 6 with two blanks. A negative number such
        ' as -3 stays one token because addSpace keeps the sign attached, so it is not read as a
        ' minus operator.
        For I = 0 To UBound(strFmlM)

            If Not B Then
                If IsNumeric(strFmlM(I)) Then n1 = I
                If StrComp(strFmlM(I), "*") = 0 Or StrComp(strFmlM(I), "/") = 0 Then B = True
            End If
            If B Then

                If StrComp(strFmlM(I), "+") = 0 Or StrComp(strFmlM(I), "-") = 0 Then
                    n2 = I - 1 : B = False
                    i2 = n2 - n1 : ReDim strsh(i2)

                    For K As Short = 0 To UBound(strsh)
                        strsh(K) = strFmlM(K + n1)
                    Next

                    MDcal(strsh)

                    For K As Short = n1 To n2
                        strFmlM(K) = strsh(K - n1)
                    Next
                    B = False

                End If

                If I = UBound(strFmlM) Then
                    n2 = I
                    B = False
                    i2 = n2 - n1 : ReDim strsh(i2)

                    For K As Short = 0 To UBound(strsh)
                        strsh(K) = strFmlM(K + n1)
                    Next

                    MDcal(strsh)

                    For K As Short = n1 To n2
                        strFmlM(K) = strsh(K - n1)
                    Next
                    B = False

                End If

            End If
        Next
        ' AddCal_in reads strFmlM1, so it is set before the call; the sum goes to slot 0 and every
        ' other slot is blanked, which is the form callers read back.
        strFmlM1 = strFmlM
        strFmlM1(0) = CStr(AddCal_in())
        For I = 1 To UBound(strFmlM1)
            strFmlM1(I) = ""
        Next
        strFmlM = strFmlM1

    End Sub

    ''' <summary>
    ''' Adds and subtracts left to right, skipping blank tokens. Any other non-numeric token becomes
    ''' the pending operator, but only + and - combine values.
    ''' </summary>
    Private Function AddCal_in() As Double
        Dim I As Short, n1 As Short, calType As String
        Dim B As Boolean, str As String
        Dim uI As Short = UBound(strFmlM1)

        For I = 0 To UBound(strFmlM1)

            If StrComp(strFmlM1(I), "") = 0 Then Continue For
            str = strFmlM1(I)

            If IsNumeric(strFmlM1(I)) Then

                If Not B Then   '第一个数字
                    calA = CDbl(str) : B = True : n1 = I
                Else     '第二个数字
                    calB = CDbl(str)
                    If StrComp(calType, "+") = 0 Or StrComp(calType, "-") = 0 Then

                        calA = asmd(calA, calB, calType) : B = True

                    End If

                End If
            Else '非数字

                calType = str
            End If

        Next
        AddCal_in = calA

    End Function

    ''' <summary>
    ''' The trig functions take degrees and ATAN returns degrees. TAN 45 and COS 90 are set to
    ''' exactly 1 and 0 so that rounding in the radian conversion does not show. A name outside the
    ''' five cases returns 0.
    ''' </summary>
    Private Function Fnct(ByRef name As String, ByRef vl As Single) As Double

        Select Case name

            Case "TAN"
                ' At 90 only a message is shown; the tangent of the converted angle is still
                ' returned.
                If vl = 90 Then MsgBox("正切90度为无穷大！")
                Fnct = Math.Tan(vl * CSng(Math.PI) / 180)
                If vl = 45 Then Fnct = 1
            Case "SIN"
                Fnct = Math.Sin(vl * CSng(Math.PI) / 180)
            Case "COS"
                Fnct = Math.Cos(vl * CSng(Math.PI) / 180)
                If vl = 90 Then Fnct = 0
            Case "ATAN"
                Fnct = Math.Atan(vl) * 180 / CSng(Math.PI)
            Case "SQRT"
                ' A negative argument returns 0 with eR set.
                If vl < 0 Then MsgBox("错误：负数开平方！") : eR = True : Exit Function
                Fnct = Math.Sqrt(vl)
        End Select

    End Function

    ''' <summary>
    ''' Removes all spaces, then rebuilds strFamular with a space on each side of every binary
    ''' operator, after each opening bracket, before each closing bracket and after each function
    ''' name. Split on spaces then yields one token per item. Example: 2*[#1-3] becomes 2 * [ #1 - 3
    ''' ].
    ''' </summary>
    Private Sub addSpace() '增加空格好分割

        Dim strOld As String = strFamular, strNew, str As String
        Dim I As Short
        str = ""
        For I = 1 To Len(strOld)
            If Not StrComp(Mid(strOld, I, 1), " ") = 0 Then
                str = str & Mid(strOld, I, 1)
            End If
        Next
        strOld = str : strNew = ""
        For I = 1 To Len(strOld)
            If StrComp(Mid(strOld, I, 1), "+") = 0 Or StrComp(Mid(strOld, I, 1), "-") = 0 _
               Or StrComp(Mid(strOld, I, 1), "*") = 0 Or StrComp(Mid(strOld, I, 1), "/") = 0 Then
                ' A leading character is copied without spaces, so an expression that starts with
                ' - keeps it as the sign of the first number.
                If I > 1 Then
                    ' A "-" after anything that cannot end an operand (a bracket, an operator or a
                    ' function name) is the number's sign and stays attached.
                    If StrComp(Mid(strOld, I, 1), "-") = 0 And InStr("0123456789.)]", Mid(strOld, I - 1, 1)) = 0 Then
                        strNew = strNew & Mid(strOld, I, 1)
                    Else
                        strNew = strNew & " " & Mid(strOld, I, 1) & " "
                    End If
                Else
                    strNew = strNew & Mid(strOld, I, 1)
                End If

            Else
                If StrComp(Mid(strOld, I, 1), "[") = 0 Or StrComp(Mid(strOld, I, 1), "(") = 0 Then
                    strNew = strNew & Mid(strOld, I, 1) & " "
                Else
                    If StrComp(Mid(strOld, I, 1), "]") = 0 Or StrComp(Mid(strOld, I, 1), ")") = 0 Then
                        strNew = strNew & " " & Mid(strOld, I, 1)
                    Else
                        ' Function names are copied whole and the loop skips their remaining
                        ' letters; ATAN is caught by the four-letter test because its first three
                        ' letters are not a three-letter name.
                        If StrComp(Mid(strOld, I, 3), "SIN") = 0 Or StrComp(Mid(strOld, I, 3), "COS") = 0 _
                            Or StrComp(Mid(strOld, I, 3), "TAN") = 0 Then
                            strNew = strNew & Mid(strOld, I, 3) & " "
                            I += 2
                        Else
                            If StrComp(Mid(strOld, I, 4), "ATAN") = 0 Or StrComp(Mid(strOld, I, 4), "SQRT") = 0 Then
                                strNew = strNew & Mid(strOld, I, 4) & " "
                                I += 3
                            Else
                                strNew = strNew & Mid(strOld, I, 1)
                            End If
                        End If

                    End If
                End If
            End If

        Next
        strFamular = strNew
    End Sub

End Class
