Public Class Line_Gsk928TEaNew
    Inherits line_Gsk928New

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Stores the raw command text before doCmdLine runs, so doCmdLine can read cmdLine.
    ''' </summary>
    Public Sub New(ByVal _cmdLine As String)
        cmdLine = _cmdLine
        doCmdLine()
    End Sub

    Public Overrides Sub Main()
        ' G90Per and GOther are reset at the start of every line, so a non-motion G code seen on
        ' an earlier line does not carry into this one.
        lineAll.G90Per = 1
        GOther = ""

        '将此行的数据转入数据库
        If lineAll.strM = "98" Or lineAll.strM = "97" Or lineAll.strM = "99" Then
            ' M98, M97 and M99 lines go only to M9897 and return, so no coordinates or G codes on
            ' such a line are processed.
            Call M9897()
            Exit Sub
        End If

        If (keyWord = "GetV") Then
            Macro928TEa.getVvalue(cmdLine)
            Exit Sub
        End If

        If (keyWord = "if") Then
            Macro928TEa.DoIf_928TEa(cmdLine)
            Exit Sub
        End If

        '将此行中的 G 代码转入数据库
        If lineAll.strG <> "" Then findG(lineAll.strG)
        If GOther = "" Then
            If lineAll.strX <> "" And IsNumeric(lineAll.strX) Then
                ' X sets an absolute diameter target. A value starting with "r" is a variable
                ' reference: lookV returns hzV(index), which is divided by 1000, so "r5" with
                ' hzV(5) = 12500 gives 12.5.
                moveType.Dnext = CType(lineAll.strX, Single)
                lineAll.mD = CType(lineAll.strX, Single)
            End If

            If Left(lineAll.strX, 1) = "r" Then
                moveType.Dnext = lookV(strX) / 1000
                lineAll.mD = lookV(strX) / 1000
            End If

            If lineAll.strZ <> "" And IsNumeric(lineAll.strZ) Then
                moveType.Lnext = CType(lineAll.strZ, Single)
                lineAll.mL = CType(lineAll.strZ, Single)
            End If

            If Left(lineAll.strZ, 1) = "r" Then
                moveType.Lnext = lookV(strZ) / 1000
                lineAll.mL = lookV(strZ) / 1000
            End If

            If lineAll.strU <> "" And IsNumeric(lineAll.strU) Then
                ' U is added to Dnext after any X on the same line has been applied, so with Dnext
                ' at 20 and U = -2 the target becomes 18.
                moveType.Dnext += CType(lineAll.strU, Single)
                lineAll.mD = moveType.Dnext
            End If

            If Left(lineAll.strU, 1) = "r" Then
                moveType.Dnext += lookV(strU) / 1000
                lineAll.mD = moveType.Dnext
            End If

            If lineAll.strW <> "" And IsNumeric(lineAll.strW) Then
                ' W adds to Lnext in the same way, after Z.
                moveType.Lnext += CType(lineAll.strW, Single)
                lineAll.mL = moveType.Lnext
            End If

            If Left(lineAll.strW, 1) = "r" Then
                moveType.Lnext += lookV(strW) / 1000
                lineAll.mL = moveType.Lnext
            End If

            If lineAll.strR <> "" And IsNumeric(lineAll.strR) Then
                lineAll.mR = CType(lineAll.strR, Single)
            End If

            If Left(lineAll.strR, 1) = "r" Then
                lineAll.mR = lookV(strR) / 1000
            End If


        End If

        '进行代数运算，执行 G 指令
        If moveType.Dnow = moveType.Dnext And moveType.Lnow = moveType.Lnext And GOther = "" Then Exit Sub
        ' This point is reached only if D or L changed, or GOther is set, because the line before
        ' returns when neither holds.
        If GOther = "" Then
            Select Case lineAll.mG_1
                Case "00", "01", "02", "03"
                    ' Turns the modal code into the move type, so "02" becomes 2.
                    moveType.mvType = CInt(lineAll.mG_1)
                    If lineAll.strR <> "" Then
                        ' Rc is updated only when the line itself carries R. mR is cleared after
                        ' the move so the radius does not apply to later lines.
                        moveType.Rc = lineAll.mR
                    End If
                    moveType.Main()
                    lineAll.mR = 0.0#
                Case "33"           '螺纹
                    If lineAll.strP <> "" Then
                        If IsNumeric(lineAll.strP) Then
                            moveType.Fm = CType(lineAll.strP, Single)
                        End If
                        If Left(lineAll.strP, 1) = "r" Then
                            moveType.Fm = lookV(strP) / 1000
                        End If
                    End If

                    If lineAll.strE <> "" Then
                        ' E is read as threads per inch and, because it comes after P, it replaces
                        ' a P pitch. For example, E = 8 gives 25.4 / 8 = 3.175.
                        moveType.Fm = 25.4 / CType(lineAll.strE, Single)
                    End If
                    moveType.mvType = movType.t螺纹切削
                    moveType.mS = lineAll.mS
                    ' A thread move is refused with a message when the spindle speed is zero or
                    ' negative.
                    If lineAll.mS <= 0 Then
                        MsgBox("车螺纹必须有适当的主轴转速。")
                        Exit Sub
                    Else
                        moveType.Main()
                    End If
                Case "90"           '单一内/外径切削循环
                    doG90()
                Case "94"           '单一端面切削循环
                    doG94()
                Case "92"           '螺纹切削循环
                    If lineAll.strP <> "" Then
                        If IsNumeric(lineAll.strP) Then
                            ' fp is the pitch handed to doG92, using the same P and E rules as
                            ' G33.
                            fp = CType(lineAll.strP, Single)
                        End If
                        If Left(lineAll.strP, 1) = "r" Then
                            fp = lookV(strP) / 1000
                        End If
                    End If

                    If lineAll.strE <> "" Then
                        fp = 25.4 / CType(lineAll.strE, Single)
                    End If
                    lineAll.doG92(fp)
            End Select
        End If

        Select Case GOther
            ' G28 and G30 both arrive as "28". They return after doG28, so any G7X cycle is
            ' skipped, while G50 and G51 fall through.
            Case "28", "30"
                doG28()
                Exit Sub
            Case "50"
                doG50()
            Case "51"
                doG51()
        End Select

        ' G7X is set by findG. Only 71, 72 and 75 build a cycle object here, and each resets G7X
        ' to 0 so the cycle runs once; other values leave G7X unchanged.
        If G7X > 0 Then
            Dim oClsG71_928TEa As ClsG71_928TEa
            Dim oClsG72_928TEa As ClsG72_928TEa
            Dim oClsG75_928 As ClsG75_928
            Select Case G7X
                Case 71
                    oClsG71_928TEa = New ClsG71_928TEa
                    oClsG71_928TEa.main()
                    G7X = 0
                Case 72
                    oClsG72_928TEa = New ClsG72_928TEa
                    oClsG72_928TEa.main()
                    G7X = 0
                Case 75
                    oClsG75_928 = New ClsG75_928
                    oClsG75_928.main()
                    G7X = 0
            End Select
        End If

    End Sub

    Public Overrides Sub findG(ByVal Gcode As String)
        Select Case Gcode
            ' One-digit forms are normalized to two digits so the Select Case in Main matches "00"
            ' to "03".
            Case "00", "0"                              '将 G00 转入数据库
                lineAll.mG_1 = "00"
            Case "01", "1"                              '将 G01 转入数据库
                lineAll.mG_1 = "01"
            Case "02", "2"                              '将 G02 转入数据库
                lineAll.mG_1 = "02"
            Case "03", "3"                              '将 G03 转入数据库
                lineAll.mG_1 = "03"
            Case "32", "33", "90", "92", "94"           '将 G32 转入数据库
                lineAll.mG_1 = Gcode
            Case "98", "99"                             '将 G98 与 G99 转入数据库
                lineAll.mG_98 = Gcode
            Case "71", "72", "73", "75", "76"
                G7X = CInt(Gcode)
                GOther = Gcode
            Case 28, 30
                GOther = "28"
            Case 50, 51
                GOther = Gcode
        End Select

        ' mR is kept only while the modal code is a 90, 92 or 94 cycle, and is cleared for every
        ' other code.
        If lineAll.mG_1 <> "90" And lineAll.mG_1 <> "92" And lineAll.mG_1 <> "94" Then
            lineAll.mR = 0.0#
        End If

    End Sub

    ''' <summary>
    ''' Returns hzV at the index after "r"; without the "r" prefix it returns 0.
    ''' </summary>
    Private Function lookV(ByVal strTmp As String) As Single
        Dim index As Global.System.Int16
        If Left(strTmp, 1) = "r" Then
            index = CInt(strTmp.Substring(1))
            lookV = hzV(index)
        End If
    End Function
    Private Sub doG51()
        Dim a As Double
        ' a is how far offL differs from offL_0. For example, offL_0 = 5 and offL = 2 give a = 3,
        ' which moves Lnow from 100 to 97, and offL becomes 5 again.
        a = frmMain.offL_0 - frmMain.offL
        frmMain.txtLnow.Text = CType(frmMain.txtLnow.Text, Double) - a
        frmMain.offL = frmMain.offL_0
        moveType.Lnow -= a
        moveType.Lnext -= a
    End Sub

End Class
