''' <summary>
''' Interprets the macro tokens of one program line. ismacro scans cmdLine for IF and GOTOB/GOTOF.
''' IfExpr splits a three-token condition at its comparison token, calFml evaluates each side with
''' myCal, and doComp compares the two results. A true condition lets the scan go on to a following
''' GOTO, which sets the run index of the main program, or of the sub program when Line_Gsk980.M98
''' is set, to the labelled line that gotoMark finds. compare, compA, compB and compMark are shared
''' fields handed between these calls, so evaluations must not overlap.
''' </summary>
Public Class MacroSms

    Public Shared cmdLine() As String
    Public Shared doneTm, tm, oldRunnumber, newRunnumber As Short
    Private Shared compMark As String = ""
    Private Shared compA, compB As Single
    Private Shared compare() As String
    Private Shared lqMark As String = ""
    Private Shared lqA, lqB As Boolean
    Public Shared firstP, secondP As Short
    Public Shared isLoop As Boolean
    ''' <summary>
    ''' Sets isMcr True when the line holds IF or GOTO, and False when it holds neither. A false IF
    ''' returns at once with isMcr still True, so no jump happens. A true IF lets the scan continue,
    ''' and the condition tokens that follow match no case. Any exception, such as IF or GOTO with
    ''' too few tokens after it, is caught and ends the scan with isMcr as last set.
    ''' </summary>
    Public Shared Sub ismacro(ByRef isMcr As Boolean)


        Dim i As Short
        Dim s As String
        Dim j As Short

        Try

            For i = 0 To UBound(cmdLine)
                Select Case cmdLine(i)
                    Case Is = "IF"
                        isMcr = True
                        s = ""
                        ' The condition is exactly the next three tokens, e.g. IF [#1 > 5] GOTOF
                        ' N10 builds " [#1 > 5]".
                        For j = (i + 1) To (i + 3)
                            s = s & " " & cmdLine(j)
                        Next
                        If IfExpr(s) Then
                        Else
                            Exit Sub
                        End If
                    Case Is = "GOTOB", "GOTOF"
                        ' gotoMark returns 0 when no line carries the label, which makes runNumber
                        ' -1.
                        If Line_Gsk980.M98 Then
                            frmMain.frmPrg_sub.runNumber = gotoMark(cmdLine(i + 1)) - 1
                        Else
                            frmMain.frmPrg1.runNumber = gotoMark(cmdLine(i + 1)) - 1
                        End If
                        isMcr = True
                        Exit Sub
                End Select
            Next
            isMcr = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the first line whose first space-separated word is the label plus a
    ''' colon, e.g. N10 matches a line starting "N10: ".
    ''' </summary>
    Public Shared Function gotoMark(ByVal mk As String) As Short

        Dim i As Short
        Dim lns() As String

        lns = frmMain.frmPrg1.prgLns
        If Line_Gsk980.M98 Then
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
    ''' One outer "(" and one outer ")" are dropped first. The first whole token that is ==, &lt;,
    ''' &gt;, &gt;=, &lt;= or &lt;&gt; splits the tokens. Those before it are placed in compare and
    ''' give compA, and those after it give compB. E.g. "[#1 &gt; 5]" sends "[#1" to the left side
    ''' and "5]" to the right.
    ''' </summary>
    Public Shared Function IfExpr(ByVal strExpr As String) As Boolean
        strExpr = Trim(strExpr)
        If strExpr.Chars(0) = "(" Then
            strExpr = strExpr.Substring(1)
        End If
        If strExpr.Chars(strExpr.Length - 1) = ")" Then
            strExpr = Left(strExpr, strExpr.Length - 1)
        End If

        Dim strFml() As String = Split(strExpr, " ")
        Dim i As Short
        Dim ie As String
        Dim j, k As Short

        For i = 0 To UBound(strFml)
            ie = strFml(i)
            Select Case ie
                Case "=="
                    compMark = "=="
                    Exit For
                Case "<"
                    compMark = "<"
                    Exit For
                Case ">"
                    compMark = ">"
                    Exit For
                Case ">="
                    compMark = ">="
                    Exit For
                Case "<="
                    compMark = "<="
                    Exit For
                Case "<>"
                    compMark = "<>"
                    Exit For
            End Select
        Next

        ReDim compare(i - 1)

        For j = 0 To i - 1
            compare(j) = strFml(j)
        Next

        compA = calFml()

        ReDim compare(UBound(strFml) - i - 1)

        For k = i + 1 To UBound(strFml)
            compare(k - i - 1) = strFml(k)
        Next

        compB = calFml()

        Return doComp(compA, compB, compMark)

    End Function

    ''' <summary>
    ''' Joins compare with no spaces, then strips one trailing ] and one leading [. So {"[#1", "+",
    ''' "2]"} reaches myCal as "#1+2", and a lone "5]" reaches it as "5".
    ''' </summary>
    Public Shared Function calFml() As Single

        Dim i As Short
        Dim stFml As String = ""

        For i = 0 To UBound(compare)
            stFml &= compare(i)
        Next

        If Right(stFml, 1) = "]" Then stFml = Left(stFml, stFml.Length - 1)
        If Left(stFml, 1) = "[" Then stFml = Right(stFml, stFml.Length - 1)

        Dim fme As New myCal
        fme.strFamular = stFml
        fme.calMain()

        Return fme.result

    End Function

    ''' <summary>
    ''' A mark other than the six handled here falls out of the Select and returns False, the
    ''' default Boolean.
    ''' </summary>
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
