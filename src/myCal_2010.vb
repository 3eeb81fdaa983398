''' <summary>
''' Evaluates an arithmetic formula held in strFamular and leaves the number in result. calMain
''' checks Log, has addSpace respace the text, splits it into tokens and replaces macro variable
''' tokens by their values. Bracketed formulas go to calN0 and flat ones straight to calN1_in. calN0
''' reduces one innermost bracket pair per pass through calN1_in. calN1_in applies SIN, COS, TAN,
''' ATAN and SQRT to the following token, then runs of * and / through MDcal, then + and - through
''' AddCal_in, with calA and calB carrying running values and eR flagging a bad operation.
''' </summary>
Class myCal_2010
    ''' <summary>
    ''' Leading character that marks a token as a macro variable; the rest of the token is the index
    ''' passed to hzV.
    ''' </summary>
    Public Shared vMark As String
#Region "(全局)变量"
    ''' <summary>
    ''' Formula text set by the caller; addSpace overwrites it with a single-space-separated form
    ''' before it is split.
    ''' </summary>
    Public strFamular As String
    Private strFml() As String
    Public result As Double
    Private haveGH As Boolean
    ''' <summary>
    ''' Running left operand and current right operand, shared by MDcal and AddCal_in; calMain
    ''' resets calA to 0 before each formula.
    ''' </summary>
    Private calA As Double, calB As Double
    ''' <summary>
    ''' Refers to the array calN1_in is reducing, so AddCal_in can read it without a parameter.
    ''' </summary>
    Private strFmlM1() As String
    ''' <summary>
    ''' Set by asmd and Fnct on a bad operation; MDcal stops as soon as it is True.
    ''' </summary>
    Private eR As Boolean
#End Region
#Region "计算方法：包含含有[]的算式和不含[]两种"
    '计算主入口：加载宏变量、参数，通过调用Fnct()函数和calN1_in()处理含函数的算式，调用分类计算方法，返回；
    Sub calMain()
        If Log = False Then ' 如果未登录则不允许使用。
            MsgBox("guest用户使用宏程序表达式功能受限制，请向作者免费索取口令！")
            Esp = True
            Exit Sub
        End If
        ' Respacing first lets Split on a single space separate operands, operators, brackets and
        ' function names.
        addSpace()
        Dim i As Short, s1 As String, ivl1 As Short
        calA = 0
        strFml = Split(strFamular, " ")
        ' 加载宏变量。
        For i = 0 To UBound(strFml)
            If strFml(i)(0) = vMark Then
                ivl1 = Right(strFml(i), strFml(i).Length - 1)
                strFml(i) = hzV(ivl1)
            End If
            ' A negated variable becomes the negated value, so a negative value gives a plain
            ' number and not "--".
            If Left(strFml(i), 2) = "-" & vMark Then
                ivl1 = Right(strFml(i), strFml(i).Length - 2)
                strFml(i) = -hzV(ivl1)
            End If
            If Left(strFml(i), 3) = "- " & vMark Then
                ivl1 = Right(strFml(i), strFml(i).Length - 3)
                strFml(i) = -hzV(ivl1)
            End If
        Next
        ' haveGH ends True only when some token is a bracket, since the loop exits at the first
        ' one.
        For Each s1 In strFml
            ' Square or round brackets send the formula through calN0, which reduces both.
            If s1 = "[" Or s1 = "]" Or s1 = "(" Or s1 = ")" Then
                haveGH = True
                Exit For
            Else
                haveGH = False
            End If
        Next
        If haveGH = False Then '无[]算式处理方法
            ' calN1_in reduces the tokens in place so that element 0 holds the value and every
            ' other element is empty.
            calN1_in(strFml)
            result = strFml(0)
        Else
            calN0()
        End If
    End Sub
    ''' <summary>
    ''' Reduces one bracket pair per pass, then evaluates the flattened tokens. For [ 2 * ( 3 + 1 )
    ''' ] the first pass puts 4 at the ( slot, the second puts 8 at the [ slot, and the third finds
    ''' no brackets, so lf and hz stay 0 and the loop ends.
    ''' </summary>
    Private Sub calN0()
        Dim i As Short
        Dim hz As Short, lf As Short
        Dim strincp(), srtFml1() As String
        Dim haveLf, haveHz As Boolean, n1 As Short
        Dim top As Short, bottom As Short, n0 As Short, n2 As Short
        Do
            hz = 0 : lf = 0
            n0 = 0
            n2 = 0
            haveHz = False : haveLf = False
            ' hz keeps the last opening bracket before the first closing one, making that pair
            ' innermost; either closing bracket closes either opening one.
            For i = 0 To UBound(strFml)
                If strFml(i) = "[" Or strFml(i) = "(" Then
                    hz = i
                    haveHz = True
                End If
                If strFml(i) = "]" Or strFml(i) = ")" Then
                    lf = i
                    haveLf = True
                    ' A closing bracket with no opening bracket before it leaves hz at or above lf
                    ' and ends the scan unreduced.
                    If hz >= lf Then
                        Exit For
                    Else
                        ' Inner tokens run from hz+1 to lf-1, so the copy has lf-hz-1 elements and
                        ' upper bound lf-hz-2.
                        ReDim strincp(lf - hz - 2)
                        For n1 = hz + 1 To lf - 1
                            strincp(n1 - hz - 1) = strFml(n1)
                        Next
                        calN1_in(strincp)
                        ' Storing the value at the opening bracket's slot keeps it directly after
                        ' a preceding function name, so SIN ( 30 ) becomes SIN 30 for calN1_in.
                        strFml(hz) = strincp(0)
                        For n0 = hz + 1 To lf
                            strFml(n0) = ""
                        Next
                    End If
                    Exit For
                End If
            Next
            ' An opening bracket without a closing one in the same pass, or the reverse, stops
            ' evaluation with result unchanged.
            If (haveHz = True And haveLf = False) Or (haveHz = False And haveLf = True) Then
                MsgBox("计算式错误：括号不成对！")
                Exit Sub
            End If
        Loop Until lf <= hz
        ' Blank slots left by reductions are skipped by MDcal and AddCal_in.
        calN1_in(strFml)
        result = strFml(0)
    End Sub
#End Region
#Region "双参数运算：就6个中的2个，加、减、乘、除、开平方、提取出参数"
    '依次计算算式片段中的乘、除运算。
    Sub MDcal(ByRef fml() As String)
        Dim i As Short, lf1 As Short, j As Short, num As Boolean
        Dim mk As String
        For i = 0 To UBound(fml)
            Dim s As String
            s = fml(i)

            If IsNumeric(fml(i)) Then
                If num = False Then
                    calA = s
                    num = True
                    fml(i) = ""
                    lf1 = i
                Else
                    calB = s
                    If mk = "*" Or mk = "/" Then
                        calA = asmd(calA, calB, mk)
                        If eR Then Exit Sub
                        fml(i) = ""
                        fml(i - 1) = ""
                        fml(lf1) = calA
                        num = True
                    End If
                End If
            Else
                If s = "*" Or s = "/" Then
                    mk = s
                End If
            End If
        Next
    End Sub
    '计算两数相加或相减或相乘或相除，根据传递的运算符号判断是加、减、乘或除。
    Function asmd(ByVal x1 As Double, ByVal x2 As Double, ByVal mk As String) As Double
        Select Case mk
            Case "+" : asmd = x1 + x2
            Case "-" : asmd = x1 - x2
            Case "*" : asmd = x1 * x2
            Case "/"
                If x2 = 0 Then
                    MsgBox("除数不得为0！")
                    eR = True
                Else
                    asmd = x1 / x2
                End If
            Case Else
                MsgBox("这不是四则运算！")
                eR = True
        End Select
    End Function
#End Region
#Region "算式行的第1法则计算(功能代号是N1)：带函数的"
    ''' <summary>
    ''' Reduces a bracket-free token array in place: functions first, then each run holding * or /
    ''' through MDcal, then the sums. For 1 + 2 * 3 - 4 the run 2 * 3 becomes 6 and two blanks, and
    ''' AddCal_in yields 3.
    ''' </summary>
    Private Sub calN1_in(ByRef strFmlM() As String)
        Dim i As Short, j1 As Short, lf1 As Short
        Dim mulDivMark As Boolean
        '计算三角函数
        For i = 0 To UBound(strFmlM)
            If strFmlM(i) = "SIN" Or strFmlM(i) = "COS" Or strFmlM(i) = "TAN" Or strFmlM(i) = "ATAN" Or strFmlM(i) = "SQRT" Then
                ' The argument is the next token, which must already be a number; it is then
                ' blanked.
                strFmlM(i) = Fnct(strFmlM(i), strFmlM(i + 1))
                strFmlM(i + 1) = ""
            End If
        Next
        '计算四则运算
        For i = 0 To UBound(strFmlM)
            If Not mulDivMark Then
                ' lf1 marks the last number before the first * or /, where the run begins.
                If IsNumeric(strFmlM(i)) Then lf1 = i
                If strFmlM(i) = "*" Or strFmlM(i) = "/" Then mulDivMark = True 'div=除号
            End If
            If mulDivMark Then
                If strFmlM(i) = "+" Or strFmlM(i) = "-" Then
                    ' A + or - after a * or / ends the run at the token before it.
                    j1 = i - 1 '加减号前面是被乘数或除数
                    mulDivMark = False
                    Dim gue As Short = j1 - lf1
                    Dim strSj(gue) As String, j0 As Short
                    For j0 = 0 To UBound(strSj)
                        strSj(j0) = strFmlM(j0 + lf1)
                    Next
                    MDcal(strSj)
                    For j0 = lf1 To j1
                        strFmlM(j0) = strSj(j0 - lf1)
                    Next
                    mulDivMark = False
                End If
                ' A run still open at the last token extends to the end.
                If i = UBound(strFmlM) Then
                    j1 = i
                    mulDivMark = False
                    Dim gue As Short = j1 - lf1
                    Dim strSj(gue) As String, j0 As Short
                    For j0 = 0 To UBound(strSj)
                        strSj(j0) = strFmlM(j0 + lf1)
                    Next
                    MDcal(strSj)
                    For j0 = lf1 To j1
                        strFmlM(j0) = strSj(j0 - lf1)
                    Next
                    mulDivMark = False
                End If
            End If
        Next
        ' Array assignment copies the reference, so these writes change the caller's array;
        ' element 0 gets the sum and the rest are emptied.
        strFmlM1 = strFmlM
        strFmlM1(0) = AddCal_in()
        For i = 1 To UBound(strFmlM1)
            strFmlM1(i) = ""
        Next
        strFmlM = strFmlM1
    End Sub
    '加减运算
    Private Function AddCal_in() As Double
        Dim i As Short, lf As Short, haveptv As Boolean, lfnum0 As Short
        Dim mk As String, lfNTj As Short, s As String
        lfNTj = UBound(strFmlM1)
        ' A "--" left at the start of the first token is stripped; negated variables are already
        ' plain numbers.
        If Left(strFmlM1(0), 2) = "--" Then strFmlM1(0) = strFmlM1(0).Substring(2)
        For i = 0 To UBound(strFmlM1)
            If strFmlM1(i) = "" Then Continue For
            s = strFmlM1(i)
            If IsNumeric(strFmlM1(i)) Then
                If haveptv = False Then
                    calA = s
                    haveptv = True
                    lfnum0 = i
                Else
                    calB = s
                    If mk = "+" Or mk = "-" Then
                        calA = asmd(calA, calB, mk)
                        haveptv = True
                    End If
                End If
            Else
                ' Any non-numeric token becomes the pending operator, so only the one just before
                ' a number counts.
                mk = s
            End If
        Next
        AddCal_in = calA
    End Function
    '内部函数：
    Private Function Fnct(ByRef name As String, ByRef vl As Single) As Double
        Select Case name
            Case "TAN"
                If vl = 90 Then MsgBox("正切90度为无穷大！")
                Fnct = Math.Tan(vl * pi / 180)
                ' Exact values replace the library's rounded ones for TAN at 45 and COS at 90.
                If vl = 45 Then Fnct = 1
            Case "SIN"
                Fnct = Math.Sin(vl * pi / 180)
            Case "COS"
                Fnct = Math.Cos(vl * pi / 180)
                If vl = 90 Then Fnct = 0
            Case "ATAN"
                Fnct = Math.Atan(vl) * 180 / pi
            Case "SQRT"
                ' A negative argument returns 0 and sets eR.
                If vl < 0 Then
                    MsgBox("错误：负数开平方！")
                    eR = True
                Else
                    Fnct = Math.Sqrt(vl)
                End If
        End Select
    End Function
#End Region
    ''' <summary>
    ''' Removes every space, then rebuilds strFamular with spaces around binary operators, after
    ''' opening and before closing brackets, and after function names.
    ''' </summary>
    Private Sub addSpace()
        Dim addspn As String, strT As String, i As Short
        strT = strFamular
        Dim strNoSp As String = ""
        For i = 1 To Len(strT)
            If Mid(strT, i, 1) <> " " Then
                strNoSp = strNoSp & Mid(strT, i, 1)
            End If
        Next

        strT = strNoSp
        addspn = ""
        For i = 1 To Len(strT)
            If Mid(strT, i, 1) = "+" Or Mid(strT, i, 1) = "-" Or Mid(strT, i, 1) = "*" Or Mid(strT, i, 1) = "/" Then
                If i > 1 Then
                    ' A "-" at the start, or after anything that cannot end an operand (a bracket,
                    ' an operator or a function name), stays attached as the number's sign, so
                    ' "2*-3" splits into "2", "*", "-3" and "[-3" into "[", "-3".
                    If Mid(strT, i, 1) = "-" And InStr("0123456789.)]", Mid(strT, i - 1, 1)) = 0 Then
                        '算式中开头、前面为"(" 等的“-”不处理。
                        addspn = addspn & Mid(strT, i, 1)
                    Else
                        addspn = addspn & " " & Mid(strT, i, 1) & " "
                    End If

                Else
                    ' A leading operator stays attached, so an initial -5 remains one token.
                    addspn = addspn & Mid(strT, i, 1)
                End If

            ElseIf Mid(strT, i, 1) = "[" Or Mid(strT, i, 1) = "(" Then
                addspn = addspn & Mid(strT, i, 1) & " "
            ElseIf Mid(strT, i, 1) = "]" Or Mid(strT, i, 1) = ")" Then
                addspn = addspn & " " & Mid(strT, i, 1)
            ElseIf Mid(strT, i, 3) = "SIN" Or Mid(strT, i, 3) = "COS" Or Mid(strT, i, 3) = "TAN" Then
                addspn = addspn & Mid(strT, i, 3) & " "
                i = i + 2
            ElseIf Mid(strT, i, 4) = "ATAN" Or Mid(strT, i, 4) = "SQRT" Then
                addspn = addspn & Mid(strT, i, 4) & " "
                i = i + 3
            Else
                addspn = addspn & Mid(strT, i, 1)
            End If
        Next
        strFamular = addspn
    End Sub
End Class
Class myCal_old
End Class
