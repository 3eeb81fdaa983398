''' <summary>
''' Interprets one macro line already split into cmdLine, acting on control words met in a
''' left-to-right scan of its tokens. An assignment evaluates the text after "=" into hzV. IF tests
''' a condition and, when it holds, lets the scan reach the THEN or GOTO that follows. GOTO, WHILE
''' and END move runNumber of the subprogram or of the main program, chosen by Line_Gsk980.M98, with
''' firstP_W and isLoop carrying a loop's start from the WHILE line to its END line.
''' </summary>
Public Class MacroFnc
    Inherits MacroHz

    '判断是宏程序语句
    Overloads Shared Sub ismacro(ByRef isMcr As Boolean)
        Dim ky As Short
        Dim tmpExt As String
        Dim ttary() As String
        Dim aryLine() As String
        Dim vNum As Short
        Dim vv As Short
        Dim restr As String
        Dim ivv As Short
        Dim ifLine As String
        Dim tempV As Short
        Dim mk As Short
        Dim Temp As Short

        aryLine = frmMain.frmPrg1.prgLns
        If Line_Gsk980.M98 Then aryLine = frmMain.frmPrg_sub.prgLns

        For ky = 0 To UBound(cmdLine)
            If cmdLine(ky) = "=" Then
                ' The token before "=" loses its first character to give the variable number, so
                ' X7 gives 7. The later tokens are joined without spaces, so 2 + 3 reaches myCal
                ' as 2+3 and the result goes to hzV(7). The scan goes on, and an assignment alone
                ' leaves isMcr False.
                vNum = CInt(cmdLine(ky - 1).Substring(1))
                tmpExt = ""
                For vv = ky + 1 To UBound(cmdLine)
                    tmpExt = tmpExt & cmdLine(vv)
                Next

                Dim myCm As New myCal
                With myCm
                    .strFamular = tmpExt
                    .calMain()
                    hzV(vNum) = CSng(.result)
                End With

            ElseIf cmdLine(ky) = "IF" Then
                '处理if语句
                isMcr = True
                ifLine = ""
                ' IfExpr gets the three tokens after IF, each preceded by a space, so IF A GT 5
                ' THEN gives " A GT 5". A false test leaves with isMcr True, skipping the THEN or
                ' GOTO part, while a true one lets the scan continue to them.
                For ivv = ky + 1 To ky + 3
                    ifLine = ifLine & " " & cmdLine(ivv)
                Next
                If Not IfExpr(ifLine) Then
                    Exit Sub
                End If
            ElseIf cmdLine(ky) = "THEN" Then
                restr = ""
                ' The remaining tokens are rejoined with single spaces and run as their own line
                ' by doThen, and nothing after THEN is scanned here.
                For tempV = ky + 1 To UBound(cmdLine)
                    If tempV = ky + 1 Then
                        restr = restr & cmdLine(tempV)
                    Else
                        restr = restr & " " & cmdLine(tempV)
                    End If
                Next
                Call doThen(restr)
                Exit Sub

            ElseIf cmdLine(ky) = "GOTO" Then
                If Line_Gsk980.M98 Then
                    ' runNumber is set one less than the position gotoMark returns for the label
                    ' token.
                    frmMain.frmPrg_sub.runNumber = gotoMark(cmdLine(ky + 1)) - 1
                Else
                    frmMain.frmPrg1.runNumber = gotoMark(cmdLine(ky + 1)) - 1
                End If
                isMcr = True
                Exit Sub

            ElseIf cmdLine(ky) = "WHILE" Then
                If Line_Gsk980.M98 Then
                    firstP_W = frmMain.frmPrg_sub.runNumber
                Else
                    firstP_W = frmMain.frmPrg1.runNumber
                End If
                DoWhile()
                isMcr = True
                Exit Sub

            ElseIf cmdLine(ky) = "END" Then
                DoEndW()
                isMcr = True
                Exit Sub

            End If
            ' Catches END tokens with a suffix such as END1, which the exact comparison misses.
            ' Unlike that branch, the scan continues afterwards.
            If Strings.Left(cmdLine(ky), 3) = "END" Then
                DoEndW()
            End If
            ' Handles a label attached to GOTO, so GOTO20 gives 20, which gotoMark searches as
            ' N20.
            If Strings.Left(cmdLine(ky), 4) = "GOTO" And cmdLine(ky).Length > 4 Then
                tmpExt = Strings.Right(cmdLine(ky), cmdLine(ky).Length - 4)

                If Line_Gsk980.M98 Then
                    frmMain.frmPrg_sub.runNumber = gotoMark(tmpExt) - 1
                Else
                    frmMain.frmPrg1.runNumber = gotoMark(tmpExt) - 1
                End If

                isMcr = True
                Exit Sub
            End If
        Next
        isMcr = False

    End Sub

    ''' <summary>
    ''' Searches ClsG71.findN for the label prefixed with N, first recording the main program's
    ''' runNumber in oldRunnumber.
    ''' </summary>
    Private Shared Function gotoMark(ByVal strtmp) As Short
        Dim Key As String
        Dim n As Short, ftst As Short
        Key = "N" & strtmp
        oldRunnumber = frmMain.frmPrg1.runNumber
        gotoMark = ClsG71.findN(Key)
    End Function

    Private Shared Sub doThen(ByVal pLine As String)
        Dim cFanuc As New SimuNCLathe2009.line_FanucNew(pLine)
        cFanuc.doCmdLine()
        cFanuc.Main()
    End Sub

    '=============while循环语法=======================
    Shared Sub DoEndW()
        ' The jump back happens only when isLoop is set, and clearing it means the WHILE handling
        ' must set it again before the next jump.
        If isLoop Then
            If Line_Gsk980.M98 Then
                frmMain.frmPrg_sub.runNumber = firstP_W - 1
            Else
                frmMain.frmPrg1.runNumber = firstP_W - 1
            End If
            isLoop = False
        End If
    End Sub

End Class
