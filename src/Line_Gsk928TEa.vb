''' <summary>
''' Interprets one line of lathe G-code held in cmdLine, extending Line_Gsk928. doCmdLine reads the
''' words of the line into shared state: the targets mD/mL and moveType.Dnext/Lnext, the feed,
''' spindle speed, radius, tool and G modes. It hands whole-line macro statements to doMacro. Main
''' splits the same line again, works out the feed rate and drives moveType.main through a single
''' move, a G90/G94/G92 four-leg cycle or a G71/G72/G75 cycle class, acting on the targets and modes
''' that doCmdLine stored. After each move, Main stops the line if Esp is set.
''' </summary>
Public Class Line_Gsk928TEa
    Inherits Line_Gsk928

    Public Overloads Overrides Sub Main()
        Dim i As Short, minL As Single, minD As Single, curL As Single, curD As Single
        Dim clsG71 As ClsG71_928TEa
        Dim clsG72 As ClsG72_928TEa
        Dim clsG75 As ClsG75_928
        LineAr = Split(cmdLine, " ")
        For i = 0 To UBound(LineAr)
            ' Only M98/M97/M99 act here: the line is handed to M9897 and nothing else on it runs,
            ' while G26/G27/G29 are matched and ignored.
            Select Case LineAr(i)  '用于通过G代码行
                Case "M98", "M97", "M99" '调用宏程序
                    M9897()
                    Exit Sub
                Case "M99" 'exit macro
                Case "G26"
                Case "G27"
                Case "G29"
                Case Else
            End Select

            ' In thread modes P gives the pitch directly and E gives threads per inch, so E8
            ' becomes 25.4 / 8 = 3.175 mm per turn. An empty word from a doubled space holds neither.
            If (Line_Gsk980.mG_1 = "33" Or Line_Gsk980.mG_1 = "92") And LineAr(i) <> "" Then
                If LineAr(i)(0) = "P" Then
                    moveType.Fm = CSng(LineAr(i).Substring(1))
                End If
                If LineAr(i)(0) = "E" Then
                    moveType.Fm = CSng(25.4 / CSng(LineAr(i).Substring(1)))
                End If
            End If
        Next
        ' Outside thread modes the feed comes from F: under G98 it is used as is, under G99 it is
        ' multiplied by spindle speed, so F0.2 at S500 gives 100.
        If mG_1 <> "33" And mG_1 <> "92" Then
            If mG_98 = "98" Then
                moveType.Fm = mF
            ElseIf mG_98 = "99" Then
                moveType.Fm = mF * mS
            End If
        End If

        ' Motion runs only when the target X (D) or Z (L) differs from the current position, so a
        ' line that repeats the current position moves nothing.
        If moveType.Dnow <> moveType.Dnext Or moveType.Lnow <> moveType.Lnext Then '实现程序的第一段，不用判断退刀！
            If moveType.Dnow <> moveType.Dnext Or moveType.Lnow <> moveType.Lnext Then
                ' Plain moves and single cycles run only while no compound cycle is pending in
                ' G7X.
                If G7X <= 0 Then
                    Select Case Line_Gsk980.mG_1 '其它与GOther合并处理
                        Case "00", "01", "02", "03"
                            moveType.mvType = mG_1
                            ' A positive R becomes the arc radius, and mR is cleared after the
                            ' move so it does not carry over to a later arc.
                            If mR > 0 Then moveType.Rc = mR
                            moveType.main()
                            mR = 0
                        Case "33"
                            moveType.mvType = movType.t螺纹切削
                            moveType.mS = mS
                            ' Threading needs a spindle speed; with S zero or less the line is
                            ' abandoned after a message, before any move.
                            If mS <= 0 Then MsgBox("车螺纹必须有适当的主轴转速。") : Return
                            moveType.main()
                        Case "90" '...y Angle  不处理!
                            ' G90 runs four legs from the start point: rapid in X at the current Z
                            ' (to mD, or mD + R for a taper), feed to (mD, mL), feed X back to the
                            ' start diameter, then rapid Z back. Start X50 Z2 with X40 Z-30 gives
                            ' X40 Z2, X40 Z-30, X50 Z-30, X50 Z2.
                            If mR <> 0 Then moveType.Dnext = mD + mR
                            minL = moveType.Lnow : minD = moveType.Dnow
                            moveType.mvType = movType.G00 : moveType.Lnext = moveType.Lnow : moveType.main() : If Esp Then Exit Sub
                            moveType.mvType = movType.G01 : moveType.Lnext = mL : moveType.Dnext = mD : moveType.main() : If Esp Then Exit Sub
                            moveType.mvType = movType.G01 : moveType.Dnext = minD : moveType.main() : If Esp Then Exit Sub
                            moveType.mvType = movType.G00 : moveType.Lnext = minL : moveType.main() : If Esp Then Exit Sub
                        Case "94" '...x Angle  不处理!
                            ' G94 uses the same four legs with the axes swapped: rapid in Z at the
                            ' current X (to mL, or mL + R), feed to (mD, mL), feed Z back to the
                            ' start, then rapid X back.
                            If mR <> 0 Then moveType.Lnext = mL + mR
                            curL = moveType.Lnow : curD = moveType.Dnow
                            moveType.mvType = movType.G00 : moveType.Dnext = moveType.Dnow : moveType.main() : If Esp Then Exit Sub
                            moveType.mvType = movType.G01 : moveType.Dnext = mD : moveType.Lnext = mL : moveType.main() : If Esp Then Exit Sub
                            moveType.mvType = movType.G01 : moveType.Lnext = curL : moveType.main() : If Esp Then Exit Sub
                            moveType.mvType = movType.G00 : moveType.Dnext = curD : moveType.main() : If Esp Then Exit Sub
                        Case "92" '...单一..螺纹
                            ' G92 rapids in X to the thread diameter (mD, or mD + R), cuts the
                            ' thread to (mD, mL) at pitch Fm, then rapids out in X and back in Z
                            ' to the saved start point.
                            If mR <> 0 Then moveType.Dnext = mD + mR

                            curD = moveType.Dnow : curL = moveType.Lnow '起点
                            moveType.mvType = movType.G00 : moveType.Lnext = moveType.Lnow : moveType.main() : If Esp Then Exit Sub
                            moveType.mvType = movType.t螺纹切削 : moveType.mS = mS : If mS <= 0 Then MsgBox("车螺纹必须有适当的主轴转速。") : Return
                            moveType.Lnext = mL : moveType.Dnext = mD : moveType.main() : If Esp Then Exit Sub
                            moveType.mvType = movType.G00 : moveType.Dnext = curD : moveType.main() : If Esp Then Exit Sub
                            moveType.mvType = movType.G00 : moveType.Lnext = curL : moveType.main() : If Esp Then Exit Sub
                    End Select
                End If
            End If

            ' A pending G71, G72 or G75 is run by a new cycle object and G7X is cleared, so the
            ' cycle runs once; this also happens only when the line changes position.
            If Line_Gsk980.G7X > 0 Then
                Select Case Line_Gsk980.G7X
                    Case 71 : clsG71 = New ClsG71_928TEa() : clsG71.main() : Line_Gsk980.G7X = 0
                    Case 72 : clsG72 = New ClsG72_928TEa() : clsG72.main() : Line_Gsk980.G7X = 0
                    Case 75 : clsG75 = New ClsG75_928() : clsG75.main() : Line_Gsk980.G7X = 0
                End Select
            End If
        End If

        ' G28/G30 ends the line after doG28, while G50 and G51 update coordinates through
        ' doG50/doG51.
        Select Case GOther
            Case "28", "30" : doG28() : Exit Sub '回到初始点..也可以G28..Z..X和M19 暂时不处理
            Case "50" : doG50()
            Case "51" : doG51()
        End Select
        If Line_Gsk980.GOther = "50" Then doG50()  '为了得到正确的xyz
        If Line_Gsk980.GOther = "51" Then doG51()  '为了得到正确的xyz
    End Sub

    Public Overloads Overrides Sub doCmdLine()
        Dim i As Short
        LineAr = Split(cmdLine, " ")
        For i = 0 To UBound(LineAr)
            '/*仙陀系统可以只改变一个值.或同时改变包括x和z所有值
            If LineAr(i) = "" Then Continue For   '解决X100 M20 I写成X100(空格)..造成的错误
            '如果为空.则继续。空格.车削同时X和z
            If doMacro(LineAr(i)) Then Exit Sub
            ' The address letter is dropped; if the value starts with the variable mark,
            ' vMark2addr replaces it with the variable's value.
            Dim mstr As String = LineAr(i).Substring(1)
            If Left(mstr, 1) = myCal_2010.vMark Then mstr = vMark2addr(LineAr(i))
            Select Case LineAr(i)(0)
                Case "G" : Call findG(mstr)
                Case "T"
                    Select Case mstr.Length
                        ' A four-digit tool word keeps its first two digits (T0203 gives "02"),
                        ' and one to three digits keep only the first digit padded with a zero (T3
                        ' gives "03"); changeTool runs only if the result differs from the current
                        ' tool.
                        Case 4 : Tnext = Left(mstr, 2)
                        Case 1, 2, 3 : Tnext = "0" & Left(mstr, 1)
                    End Select
                    If Tnext <> moveType.mT Then
                        changeTool(Tnext)
                    End If
                Case "X"
                    ' Under G50, X and Z words are not taken as a target.
                    If GOther = "50" Then Continue For
                    ' Absolute X sets both the move target and mD, which the canned cycles in Main
                    ' use as their end diameter.
                    moveType.Dnext = CSng(mstr) : mD = CSng(mstr)
                Case "Z"
                    If GOther = "50" Then Continue For
                    moveType.Lnext = CSng(mstr) : mL = CSng(mstr)
                Case "R" : mR = CSng(mstr)
                Case "U"
                    ' U and W are ignored while a compound cycle is pending; otherwise they are
                    ' added to the current position, so U-2 from X40 gives a target of 38.
                    If Line_Gsk980.G7X <> 0 Then Continue For
                    moveType.Dnext = CSng(mstr) + moveType.Dnow : mD = CSng(mstr) + moveType.Dnow
                Case "W"
                    If Line_Gsk980.G7X <> 0 Then Continue For
                    moveType.Lnext = CSng(mstr) + moveType.Lnow : mL = CSng(mstr) + moveType.Lnow
                Case "M"
                    ' M30 or M02 sets endPrg and stops reading, so any later words on the line are
                    ' ignored.
                    If LineAr(i) = "M30" Or LineAr(i) = "M02" Then
                        endPrg = True : Return
                    End If
                Case "F" : Line_Gsk980.mF = CSng(mstr)
                ' CInt rounds a fractional spindle speed to a whole number.
                Case "S" : Line_Gsk980.mS = CInt(mstr)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' A word "if" sends cmdLine to DoIf_928TEa, and a word starting with a lowercase r sends it to
    ''' getVvalue when "=" appears anywhere in the line; True makes doCmdLine stop reading the line.
    ''' </summary>
    Friend Overridable Function doMacro(ByVal LineArr) As Boolean
        If LineArr = "if" Then
            Macro928TEa.DoIf_928TEa(cmdLine)
            Return True
        ElseIf Left(LineArr, 1) = "r" And InStr(cmdLine, "=") > 0 Then
            Macro928TEa.getVvalue(cmdLine)
            Return True
        End If
        Return False
    End Function

    Friend Overridable Function vMark2addr(ByVal strWord As String) As String
        Dim mstr As String = strWord.Substring(1)
        If strWord(0) = "X" Or strWord(0) = "Z" Or strWord(0) = "R" Or strWord(0) = "U" Or strWord(0) = "W" Or strWord(0) = "P" Or strWord(0) = "E" Then
            ' For the letters listed, the digits after the letter and the mark index hzV, and that
            ' value is divided by 1000: with hzV(5) = 25000, X followed by the mark and 5 yields
            ' 25. Any other letter gets a message and an empty result.
            Dim i As Short = CInt(mstr.Substring(1)) : mstr = hzV(i) / 1000
        Else
            MsgBox("本软件不支持用变量给" & strWord(0) & "代码赋值！") : mstr = "" '直接赋空值..与理理论不符！ 不能运行！
        End If
        Return mstr
    End Function

    Private Sub doG51()
        ' Lxh is how far offL has drifted from offL_0, and it is subtracted from the displayed Z
        ' and from moveType's current and target Z so all three stay in step: offL_0 = 10 and offL
        ' = 4 give Lxh = 6, so a displayed 50 becomes 44. Because offL is then set to offL_0, a
        ' repeat call shifts by zero.
        Dim Lxh As Double = frmMain.offL_0 - frmMain.offL
        frmMain.txtLnow.Text = CDbl(frmMain.txtLnow.Text) - Lxh
        frmMain.offL = frmMain.offL_0

        moveType.Lnow = CSng(moveType.Lnow - Lxh)
        moveType.Lnext = CSng(moveType.Lnext - Lxh)
    End Sub
End Class
