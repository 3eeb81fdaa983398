' Executes one macro block: an H code followed by P, Q and R operands at fixed positions. doCmdLn
' finds the code, keeps it in Htype and passes its index to doPv, doQ and doR, which read the
' tokens one, two and three places later into the number and value fields. main uses only those
' fields, so doCmdLn must run first on the same instance. Arithmetic codes write into the shared
' hzV table, while H80 to H86 set Skip and gotoIndex for the caller. A block with no H code leaves
' Htype and the operands of the previous block in place.
Option Strict Off
Option Explicit On
Public Class ClsG65
    Public cmdLine() As String, Skip As Boolean, gotoIndex As Short
    Dim Pnumber, Qnumber, Rnumber As Short, Qvalue, Rvalue As Single, TDa As Short
    Dim Htype As String, NMark As String

    ''' <summary>
    ''' Every case exits, so only the first listed code is handled; the operand tokens after it are
    ''' read by index and must exist.
    ''' </summary>
    Sub doCmdLn()
        Dim i As Short
        For i = 0 To UBound(cmdLine)
            If Left(cmdLine(i), 1) = "H" Then Htype = cmdLine(i)
            Select Case cmdLine(i)
                Case "H01", "H21"
                    doPv(i)
                    doQ(i)
                    Exit Sub
                Case "H02", "H03", "H04", "H05", _
                     "H31", "H32", "H33"
                    doPv(i)
                    doQ(i)
                    doR(i)
                    Exit Sub
                Case "H80"
                    ' Here P names a block label, not a variable: "P20" becomes NMark "N20" for
                    ' findN.
                    If Left(cmdLine(i + 1), 1) = "P" Then
                        NMark = "N" & cmdLine(i + 1).Substring(1)
                    End If
                    Exit Sub
                Case "H81", "H82", "H83", "H84", "H85", "H86"
                    If Left(cmdLine(i + 1), 1) = "P" Then
                        NMark = "N" & cmdLine(i + 1).Substring(1)
                    End If
                    doQ(i)
                    doR(i)
                    Exit Sub
            End Select
        Next i
    End Sub
    Private Sub doPv(ByVal i As Short)
        If Left(cmdLine(i + 1), 2) = "P#" Then
            Dim kk As Short
            ' Only the last three digits are read, so a variable number above 999 is cut short.
            ' "\" binds looser than "*", so TDa is kk \ 10000, which is 0: "P#105" gives
            ' Pnumber = 105, the variable #105 as everywhere else.
            kk = CInt(Right(cmdLine(i + 1).Substring(2), 3))
            TDa = kk \ 100 * 100 'Temp人工补偿号100及以上的系列，如#205
            Pnumber = kk - TDa       'Temp
        End If
    End Sub

    ''' <summary>
    ''' Q#n reads variable n from hzV, Q-#n reads it negated, and a plain number such as Q12.5
    ''' converts directly to 12.5 because Option Strict is off; anything else keeps the old Qvalue.
    ''' </summary>
    Private Sub doQ(ByVal i As Short)
        If Left(cmdLine(i + 2), 2) = "Q#" Then
            Dim kk As Short
            kk = CInt(Right(cmdLine(i + 2).Substring(2), 3))
            TDa = kk \ 100 * 100    'Temp人工补偿号100及以上的系列，如#205
            Qnumber = CInt(Right(cmdLine(i + 2).Substring(2), 3)) - TDa      'Temp
            Qvalue = hzV(Qnumber)
        ElseIf Left(cmdLine(i + 2), 3) = "Q-#" Then
            ' TDa is 0 here as in doPv, so Q-#105 gives Qnumber 105.
            Qnumber = CInt(Right(cmdLine(i + 2).Substring(3), 3)) - TDa  'Temp
            Qvalue = -1 * hzV(Qnumber)
        ElseIf IsNumeric(cmdLine(i + 2).Substring(1)) Then
            Qvalue = cmdLine(i + 2).Substring(1)
        End If
    End Sub
    Private Sub doR(ByVal i As Short)
        ' Without Log, R is not read: Esp is raised and Rvalue keeps an earlier block's value.
        If Not Log Then
            MsgBox("guest用户使用宏程序表达式功能受限制，请向作者免费索取口令！")
            Esp = True
            Exit Sub
        End If

        If Left(cmdLine(i + 3), 2) = "R#" Then
            Dim kk As Short
            kk = CInt(Right(cmdLine(i + 3).Substring(2), 3))
            TDa = kk \ 100 * 100    'Temp人工补偿号100及以上的系列，如#205
            Rnumber = CInt(Right(cmdLine(i + 3).Substring(2), 3)) - TDa      'Temp
            Rvalue = hzV(Rnumber)
        ElseIf Left(cmdLine(i + 3), 3) = "R-#" Then
            Rnumber = CInt(Right(cmdLine(i + 3).Substring(3), 3)) - TDa  'Temp
            Rvalue = -1 * hzV(Rnumber)
        ElseIf IsNumeric(cmdLine(i + 3).Substring(1)) Then
            Rvalue = cmdLine(i + 3).Substring(1)
        End If
    End Sub
    Sub main()
        Select Case Htype
            Case "H01"
                hzV(Pnumber) = Qvalue
            Case "H02"
                hzV(Pnumber) = Qvalue + Rvalue
            Case "H03"
                hzV(Pnumber) = Qvalue - Rvalue
            Case "H04"
                hzV(Pnumber) = Qvalue * Rvalue
            Case "H05"
                ' On a zero divisor hzV is not written and dataErr is raised for the caller.
                If Rvalue <> 0 Then
                    hzV(Pnumber) = Qvalue / Rvalue
                Else
                    MsgBox("错误：除数为0！")
                    dataErr = True
                    Exit Sub
                End If
            Case "H21"
                ' Math.Sqrt gives NaN for a negative Q, and that NaN is stored.
                hzV(Pnumber) = Math.Sqrt(Qvalue)
            Case "H31"
                ' R is in degrees: Q10 R30 gives 10 * sin(30°) = 5.
                hzV(Pnumber) = Qvalue * Math.Sin(Rvalue * pi / 180)
            Case "H32"
                hzV(Pnumber) = Qvalue * Math.Cos(Rvalue * pi / 180)
            Case "H33"
                hzV(Pnumber) = Qvalue * Math.Tan(Rvalue * pi / 180)
            Case "H80"
                ' If no line starts with NMark, findN returns 0, the first program line.
                gotoIndex = ClsG71.findN(NMark)
                Skip = True
                gotoIndex = ClsG71.findN(NMark)
            Case "H81"
                ' Compare codes jump when the test holds and otherwise clear Skip; arithmetic
                ' codes leave Skip and gotoIndex as they were.
                If Qvalue = Rvalue Then
                    gotoIndex = ClsG71.findN(NMark)
                    Skip = True
                    gotoIndex = ClsG71.findN(NMark)
                Else
                    Skip = False
                End If
            Case "H82"
                If Qvalue <> Rvalue Then
                    gotoIndex = ClsG71.findN(NMark)
                    Skip = True
                    gotoIndex = ClsG71.findN(NMark)
                Else
                    Skip = False
                End If
            Case "H83"
                If Qvalue > Rvalue Then
                    gotoIndex = ClsG71.findN(NMark)
                    Skip = True
                    gotoIndex = ClsG71.findN(NMark)
                Else
                    Skip = False
                End If
            Case "H84"
                If Qvalue < Rvalue Then
                    gotoIndex = ClsG71.findN(NMark)
                    Skip = True
                    gotoIndex = ClsG71.findN(NMark)
                Else
                    Skip = False
                End If
            Case "H85"
                If Qvalue >= Rvalue Then
                    gotoIndex = ClsG71.findN(NMark)
                    Skip = True
                    gotoIndex = ClsG71.findN(NMark)
                Else
                    Skip = False
                End If
            Case "H86"
                If Qvalue <= Rvalue Then
                    gotoIndex = ClsG71.findN(NMark)
                    Skip = True
                    gotoIndex = ClsG71.findN(NMark)
                Else
                    Skip = False
                End If
        End Select
    End Sub
End Class
