''' <summary>
''' Interprets conditional lines for the 928TEa dialect. DoIf_928TEa splits "if … then … else …" and
''' IfExpr evaluates the condition by passing both operands through calFml and comparing them with
''' doComp. The chosen clause then either moves frmMain.frmPrg1.runNumber to a labelled line or
''' assigns a variable in MdlVar.hzV. Formulas go through trnsMark before myCal_2010 evaluates them,
''' and errors set the shared dataErr flag.
''' </summary>
Public Class Macro928TEa
    Public Shared cmdLine() As String ''为了采用mapping 将bas文件的函数变成新类的Shared 函数。
    Public Shared doneTm As Short ''为了按本函数来解释的
    Public Shared tm As Short ''为了按本函数来解释的
    Public Shared oldRunnumber, newRunnumber As Short
    Private Shared compA, compB As Single ''for ques
    Private Shared compare() As String
    Private Shared lqA, lqB As Boolean
    Private Shared compMark As String = ""
    Private Shared lqMark As String = ""

    Public Shared firstP, secondP As Short
    Public Shared isLoop As Boolean

    ''' <summary>
    ''' The number between the one-character mark and "=" indexes MdlVar.hzV, and the text after "="
    ''' is evaluated. For mark+"12=5*2", pos is 4, Left("12=5*2", 2) gives 12 and Right takes the
    ''' last 3 characters, "5*2". A line without the mark or without "=" leaves hzV unchanged.
    ''' </summary>
    Public Shared Sub getVvalue(ByVal strLine As String)
        Dim words() As String, fml As String
        Dim pos As Short
        Dim Vno As Short

        words = Split(strLine, " ")
        If Left(words(0), 1) = "N" Then
            ' Replace removes every occurrence of that first word, not just the leading one.
            strLine = Trim(Replace(strLine, words(0), ""))
        End If

        If Left(strLine, 1) = myCal_2010.vMark Then

            pos = InStr(strLine, "=")
            If pos > 0 Then
                Vno = CInt(Left(strLine.Substring(1), pos - 2))
                fml = Right(strLine, strLine.Length - pos)
                MdlVar.hzV(Vno) = calFml(fml)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Positions are the 1-based first occurrences of the keywords. For "if a &gt; b then P10 else
    ''' P20" they are 1, 10 and 19, giving "a &gt; b", "P10" and "P20". The offsets assume single
    ''' spaces around each keyword.
    ''' </summary>
    Public Shared Sub DoIf_928TEa(ByVal strLine As String)
        Dim ifPosi, thenPosi, elsePosi As Short
        Dim strExpr, thenSen, elseSen As String
        Dim thenObj, thenFst, elseObj, elsefst As String
        elseSen = "" ''elseSen是防止没有else时错误.
        ifPosi = InStr(strLine, "if")
        thenPosi = InStr(strLine, "then")
        elsePosi = InStr(strLine, "else")
        strExpr = Mid(strLine, ifPosi + 3, thenPosi - ifPosi - 4)
        If elsePosi > 0 Then
            thenSen = Mid(strLine, thenPosi + 5, elsePosi - thenPosi - 6)
            elseSen = Right(strLine, strLine.Length - elsePosi - 4)
        Else
            thenSen = Right(strLine, strLine.Length - thenPosi - 4)
        End If

        ' The outer parentheses are removed by dropping the first and last characters.
        If Left(strExpr, 1) = "(" Then
            strExpr = Mid(strExpr, 2, strExpr.Length - 2)
        End If

        If IfExpr(strExpr) Then
            thenFst = Left(thenSen, 1) ''首字母
            thenObj = thenSen.Substring(1)

            ' P jumps to the line labelled N plus the rest of the clause, H does nothing, and r
            ' hands the whole clause to getVvalue, whose own mark check then applies.
            Select Case thenFst
                Case "P"
                    thenObj = "N" + thenObj
                    oldRunnumber = frmMain.frmPrg1.runNumber
                    newRunnumber = ClsG71.findN(thenObj) - 1 ''返回的是第一个N指令的序号, -1是因为runnumber是从零开始记，要指到N前一行.
                    frmMain.frmPrg1.runNumber = newRunnumber
                Case "H"

                Case "r" ''给V1赋值
                    getVvalue(thenSen)
                Case Else
                    MsgBox("then 后面的执行语句错误！")
                    dataErr = True
                    Exit Sub
            End Select

        Else  ''if不为真时那么就是else里的值了.
            ' Without an else part, elseSen stays empty and a false condition does nothing.
            If elseSen.Length > 0 Then

                elsefst = Left(elseSen, 1) ''首字母
                elseObj = elseSen.Substring(1)

                Select Case elsefst
                    Case "P"
                        elseObj = "N" + elseObj
                        oldRunnumber = frmMain.frmPrg1.runNumber
                        newRunnumber = ClsG71.findN(elseObj) - 1 ''返回的是第一个N指令的序号
                        frmMain.frmPrg1.runNumber = newRunnumber


                    Case "H"

                    Case "r" '给V1赋值
                        getVvalue(elseSen)


                    Case Else
                        MsgBox("else 后面的执行语句错误！")
                        dataErr = True
                        Exit Sub
                End Select
            End If

        End If

    End Sub

    ''' <summary>
    ''' Expects "left op right" separated by single spaces; for example, "2*3 &gt; 5" evaluates to 6
    ''' &gt; 5, which is True. Fewer than three tokens make cmd(2) raise an error. The local compA
    ''' and compB hide the shared fields of the same names, while compMark is stored in the shared
    ''' field.
    ''' </summary>
    Public Shared Function IfExpr(ByVal strExpr As String) As Boolean
        Dim cmd() As String, comp, comp2 As String
        Dim compA, compB As Double
        strExpr = Trim(strExpr)
        cmd = Split(strExpr, " ")
        comp = cmd(0)
        comp2 = cmd(2)
        compMark = cmd(1)
        compA = calFml(comp)
        compB = calFml(comp2)
        Return doComp(compA, compB, compMark)
    End Function

    Public Shared Function calFml(ByVal Fml As String) As Double
        ''注意下面的转换
        Fml = trnsMark(Fml)
        Dim cal1 As New myCal_2010
        cal1.strFamular = Fml
        cal1.calMain()
        Return cal1.result
    End Function

    ''' <summary>
    ''' atan is replaced before tan, so with the default case-sensitive Replace its part is already
    ''' "TAN" and is not matched again. Round brackets become square ones before the text reaches
    ''' the calculator.
    ''' </summary>
    Friend Shared Function trnsMark(ByVal fml As String) As String
        fml = Replace(fml, "sin", "SIN")
        fml = Replace(fml, "cos", "COS")
        fml = Replace(fml, "atan", "ATAN")
        fml = Replace(fml, "tan", "TAN")
        fml = Replace(fml, "sqr", "SQRT")

        fml = Replace(fml, "(", "[")
        fml = Replace(fml, ")", "]")
        Return fml
    End Function

    ''' <summary>
    ''' Equality is an exact Double comparison. Any other operator shows a message, sets dataErr and
    ''' returns False, the function's default value.
    ''' </summary>
    Public Shared Function doComp(ByVal a As Double, ByVal b As Double, ByVal mk As String) As Boolean
        Select Case mk
            Case ">"
                If a > b Then
                    Return True
                Else
                    Return False
                End If
            Case "<"
                If a < b Then
                    Return True
                Else
                    Return False
                End If
            Case "="
                If a = b Then
                    Return True
                Else
                    Return False
                End If
            Case Else
                MsgBox("928TEa比较运算只能用 > 、< 、=")
                dataErr = True
        End Select
    End Function
End Class
