''' <summary>
''' Handles the macro statements of a line. getVvalue evaluates assignments into hzV. doGoto
''' evaluates an IF condition and jumps on GOTOB/GOTOF by setting the run index of the main program,
''' or of the sub program when Line_GSK980New.M98 is set. Every expression goes through trnsMark,
''' which turns round brackets into square ones, and is then evaluated by myCal_2010.
''' </summary>
Public Class MacroSmsNew

    Public Shared cmdLine() As String
    Public Shared doneTm, tm, oldRunnumber, newRunnumber As Short
    Private Shared compMark As String = ""
    Private Shared compA, compB As Single
    Private Shared compare() As String
    Private Shared lqMark As String = ""
    Private Shared lqA, lqB As Boolean
    Public Shared firstP, secondP, firstP_W As Short
    Public Shared isLoop, isLoop_If As Boolean

    ''' <summary>
    ''' A leading word that starts with N is removed first. Each remaining token is an assignment
    ''' when it starts with the one-character myCal_2010.vMark and contains =. For the mark followed
    ''' by 12=[2+3], s0 is 4, the index is 12, and "[2+3]" is evaluated into hzV(12). A non-numeric
    ''' index, or one outside 0 to 199, raises an exception to the caller.
    ''' </summary>
    Public Shared Sub getVvalue(ByVal strLine As String)
        Dim words() As String
        words = Split(strLine, " ")
        If Left(words(0), 1) = "N" Then strLine = Trim(Replace(strLine, words(0), ""))
        Dim sstmp() As String
        sstmp = Split(strLine, " ")

        Dim i, s0, ord As Short
        Dim s1 As String
        For i = 0 To UBound(sstmp)

            If Left(sstmp(i), 1) = myCal_2010.vMark Then
                '设定值
                s0 = InStr(sstmp(i), "=")
                If s0 > 0 Then
                    ord = CInt(Microsoft.VisualBasic.Left(sstmp(i).Substring(1), s0 - 2))
                    s1 = Microsoft.VisualBasic.Right(sstmp(i), sstmp(i).Length - s0)
                    hzV(ord) = calFml(s1)
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' The Double result is narrowed to Single when getVvalue stores it in hzV, and again when
    ''' IfExpr passes it to doComp.
    ''' </summary>
    Public Shared Function calFml(ByVal Fml As String) As Double

        Fml = trnsMark(Fml)

        Dim fme As New myCal_2010
        fme.strFamular = Fml
        fme.calMain()

        Return fme.result

    End Function

    ''' <summary>
    ''' Follows the same path as ismacro in MacroSms but keeps no flag. A false IF returns at once,
    ''' and a true one lets the scan reach the GOTO. A missing label makes gotoMark return 0, so
    ''' runNumber becomes -1. Nothing is caught here, so an IF or GOTO with too few tokens after it
    ''' throws to the caller.
    ''' </summary>
    Public Shared Sub doGoto(ByVal strLine() As String)


        Dim i As Short
        Dim s As String
        Dim j As Short

        For i = 0 To UBound(strLine)
            Select Case strLine(i)
                Case Is = "IF"
                    s = ""
                    For j = (i + 1) To (i + 3)
                        s = s & " " & strLine(j)
                    Next
                    If IfExpr(s) Then
                    Else
                        Exit Sub
                    End If
                Case Is = "GOTOB", "GOTOF"
                    If Line_GSK980New.M98 Then
                        frmMain.frmPrg_sub.runNumber = gotoMark(strLine(i + 1)) - 1
                    Else
                        frmMain.frmPrg1.runNumber = gotoMark(strLine(i + 1)) - 1
                    End If
                    Exit Sub
            End Select
        Next

    End Sub

    Friend Shared Function trnsMark(fml As String) As String
        fml = Replace(fml, "(", "[")
        fml = Replace(fml, ")", "]")
        Return fml
    End Function

    Public Shared Function gotoMark(ByVal mk As String) As Short

        Dim i As Short
        Dim lns() As String

        lns = frmMain.frmPrg1.prgLns
        If Line_GSK980New.M98 Then
            lns = frmMain.frmPrg_sub.prgLns
        End If

        For i = 0 To UBound(lns)
            Dim ss As String() = Split(lns(i), " ")

            If ss(0) = mk & ":" Then
                gotoMark = i
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Expects exactly "left op right" after trimming, which doGoto builds from three tokens, e.g.
    ''' "#1 &gt; 5". cm(1) becomes compMark as it stands, and a mark doComp does not know makes it
    ''' return False.
    ''' </summary>
    Public Shared Function IfExpr(ByVal strExpr As String) As Boolean

        strExpr = Trim(strExpr)
        Dim ie, cm22, cm23 As String
        Dim cm() As String
        cm = Split(strExpr)
        cm22 = cm(0)
        cm23 = cm(2)
        compMark = cm(1)

        Dim a, b As Double
        a = calFml(cm22)
        b = calFml(cm23)
        Return doComp(a, b, compMark)

    End Function

    Public Shared Function doComp(ByVal a As Single, ByVal b As Single, ByVal mk As String) As Boolean
        Select Case mk
            Case ">"
                If a > b Then
                    Return True
                Else
                    Return False
                End If
            Case ">="
                If a >= b Then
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
            Case "<="
                If a <= b Then
                    Return True
                Else
                    Return False
                End If
            Case "=="
                If a = b Then
                    Return True
                Else
                    Return False
                End If
            Case "<>"
                If a <> b Then
                    Return True
                Else
                    Return False
                End If
        End Select
    End Function

End Class
