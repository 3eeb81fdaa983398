''' <summary>
''' Runs a multi-pass turning cycle described by two blocks and a contour stored elsewhere in the
''' program, plus the finishing pass G70 along that contour. main takes depth, retract and feed from
''' the current block, and allowance and the P and Q labels from the next. It finds both labels with
''' findN and parses each block between them into G71Data_1 through lineAll. runG71 then cuts passes
''' stepped in diameter, using calZ and do_CalZ to find where each pass meets the contour, traces
''' the contour with the allowance added and returns to the start. G70 retraces the stored contour
''' without allowance, so it relies on the G71Data_1, D0 and L0 that main left on this instance.
''' </summary>
Public Class ClsG71
    Public U1, W1, R1, U2, W2 As Single, startN, endN As Short
    Protected Pn, Qn As String
    Public D0, L0 As Single
    Protected Inside As Boolean
    Public Shared outG71 As Boolean, outG72 As Boolean
    Friend Structure G71Data
        Public Gcd As String, Dn, Ln, Rn As Single
    End Structure
    Friend G71Data_1() As G71Data

    Public Overridable Sub main()

        ' Inside a subprogram the cycle's blocks and contour are in the subprogram's listing.
        Dim prg As frmPrg = If(Line_GSK980New.M98, frmMain.frmPrg_sub, frmMain.frmPrg1)
        ' Tokens are read by their first letter only, so the G word and unknown letters are
        ' ignored; every token must be non-empty.
        Dim line1() As String = Split(prg.prgLns(prg.runNumber), " ")
        Dim line2() As String = Split(prg.prgLns(prg.runNumber + 1), " ")
        D0 = moveType.Dnow 'Temp
        L0 = moveType.Lnow
        Dim i As Short
        For i = 0 To UBound(line1)
            Dim cmd As String = line1(i).Substring(1)
            Select Case line1(i)(0)
                Case "U"c
                    U1 = CSng(cmd)  'U
                Case "W"c
                    W1 = CSng(cmd)  'W 仅为W轴的变化量，不是实际工件长度
                Case "R"c
                    R1 = CSng(cmd)  'R
                Case "F"c
                    moveType.Fm = CSng(cmd)  'F
            End Select
        Next i

        For i = 0 To UBound(line2)
            Dim cmd As String = line2(i).Substring(1)
            Select Case line2(i)(0)
                Case "U"c
                    U2 = CSng(cmd)  'U
                Case "W"c
                    W2 = CSng(cmd)  'W
                Case "P"c
                    Pn = "N" + cmd  'P
                Case "Q"c
                    Qn = "N" + cmd   'Q
            End Select
        Next i

        Dim pcd As New lineAll
        ' G71Data_1 gets one entry per block from P to Q inclusive: indices 12 to 18 give seven
        ' entries.
        startN = findN(Pn)
        endN = findN(Qn)
        ReDim G71Data_1(endN - startN)    '路径数组

        Dim oldLine() As String = prg.prgLns
        Dim oldG7X As String = Line_GSK980New.G7X
        ' G7X is 0 only while the contour is parsed; each result is read from lineAll's shared
        ' fields straight after its doCmdLine_71 call.
        Line_GSK980New.G7X = 0
        For i = startN To endN   '读取路径到数组
            pcd.cmdLine = oldLine(i)
            pcd.doCmdLine_71()
            G71Data_1(i - startN).Gcd = lineAll.mG_1
            G71Data_1(i - startN).Dn = lineAll.mD
            G71Data_1(i - startN).Ln = lineAll.mL
            G71Data_1(i - startN).Rn = lineAll.mR
        Next i
        Line_GSK980New.G7X = CShort(oldG7X)
        runG71()
        If reset Or Esp Then Line_GSK980New.G7X = 0
    End Sub
    Shared Sub doEsp()
        Dim i As Short   'Temp
        My.Application.DoEvents()       'Temp
        If dataErr = True Or Esp = True Then
            frmMain.frmPrg1.ln.g7x = 0
            frmMain.frmPrg1.ln.isg70 = False
        End If
    End Sub
    Overridable Sub runG71()  '精车外圆

        Dim startPoint As Single
        startPoint = G71Data_1(0).Dn + U2
        moveType.Dnow = D0       'Temp
        moveType.Lnow = L0       'Temp
        ' When the contour starts below the start diameter D0 the cut is external, so U1 is
        ' negated to step the diameter down; otherwise the cut is internal and R1 is negated so
        ' the retract also reduces the diameter.
        If startPoint < D0 Then
            U1 = -1 * U1
            Inside = False
        Else
            R1 = -1 * R1    'Temp刀补和粗车修改R1，减轻开销   '地址changed after go逆序 方案可解决多值但仍有bug
            Inside = True
        End If
        ' Example, external, D0 = 50, U1 = 2, U2 = 0.5, first contour diameter 30: y takes 45.5,
        ' 41.5, 37.5, 33.5 and stops before 29.5. Each pass rapids to y + U2, feeds in Z to
        ' calZ(y) + W2, backs off by R1 and rapids back to L0.
        For y = D0 + U1 * 2 - U2 To G71Data_1(0).Dn Step U1 * 2
            moveType.mvType = "00"
            moveType.Dnext = y + U2
            moveType.Lnext = L0
            moveType.main()
            ' Leaving on reset skips the return move, so outG71 stays unset and runNumber is not
            ' moved to endN.
            If reset = True Then Exit Sub
            moveType.mvType = "01"
            moveType.Lnext = calZ(y) + W2
            moveType.main()
            If reset = True Then Exit Sub
            moveType.mvType = "01"
            moveType.Dnext = y + R1 + U2
            moveType.main()
            If reset = True Then Exit Sub
            moveType.mvType = "00"
            moveType.Lnext = L0
            moveType.main()
            If reset = True Then Exit Sub
        Next
        Dim i As Short
        For i = 0 To UBound(G71Data_1)
            moveType.mvType = G71Data_1(i).Gcd
            moveType.Dnext = G71Data_1(i).Dn + U2
            moveType.Lnext = G71Data_1(i).Ln + W2
            moveType.Rc = G71Data_1(i).Rn
            moveType.main()
            If reset = True Then Exit Sub
        Next i
        moveType.mvType = 0
        moveType.Dnext = D0
        moveType.Lnext = L0
        moveType.main() 'Temp
        Dim tmp As Object = frmMain.frmPrg1.runNumber   'Temp
        ' Resuming at endN keeps the contour blocks from being run again as ordinary moves, in the
        ' subprogram when the cycle is in one.
        Dim prg As frmPrg = If(Line_GSK980New.M98, frmMain.frmPrg_sub, frmMain.frmPrg1)
        prg.runNumber = endN
        outG71 = True           'Temp
    End Sub
    Sub G70()
        Dim i As Short
        ' On reset the contour and both completion flags are cleared; since G71Data_1 is emptied
        ' either way, main must run again before another G70.
        For i = 0 To UBound(G71Data_1) '路径数组
            moveType.mvType = G71Data_1(i).Gcd
            moveType.Dnext = G71Data_1(i).Dn
            moveType.Lnext = G71Data_1(i).Ln
            moveType.Rc = G71Data_1(i).Rn
            moveType.main()
            If reset = True Then
                G71Data_1 = Nothing
                outG71 = False           'Temp
                outG72 = False           'Temp
                Line_GSK980New.isG70 = False
                Exit Sub    'Temp
            End If

            doEsp()
        Next i
        moveType.mvType = 0
        moveType.Dnext = D0
        moveType.Lnext = L0
        moveType.main() 'Temp
        Line_GSK980New.isG70 = False
        G71Data_1 = Nothing        'Temp
        outG71 = False           'Temp
        outG72 = False           'Temp
    End Sub
    ''' <summary>
    ''' Matches the first space-separated token exactly, so "N20" finds "N20 G01 ..." but not
    ''' "N020"; with no match the result is 0.
    ''' </summary>
    Shared Function findN(ByVal NMark As String) As Short
        Dim searchN() As String
        Dim prgLines() As String = frmMain.frmPrg1.prgLns
        If Line_GSK980New.M98 = True Then prgLines = frmMain.frmPrg_sub.prgLns
        Dim i As Short
        For i = 0 To UBound(prgLines)
            searchN = Split(prgLines(i), " ")
            If searchN(0) = NMark Then
                findN = i
                Exit For
            End If
        Next i
    End Function
    Overridable Function calZ(y As Single) As Single
        ' A diameter beyond the last contour point ends the pass at that point's Z; the caller adds
        ' W2, as for any other Z found here.
        If (y < G71Data_1(UBound(G71Data_1)).Dn And Inside = True) Or (y > G71Data_1(UBound(G71Data_1)).Dn And Inside = False) Then
            calZ = G71Data_1(UBound(G71Data_1)).Ln
            Exit Function
        End If

        Dim i As Short
        ' The first point from index 1 whose diameter reaches y in the cutting direction ends y's
        ' segment; points level in diameter with the previous one are skipped, and with no match
        ' the result is 0.
        For i = 1 To UBound(G71Data_1)  '路径数组
            If (y >= G71Data_1(i).Dn And Inside = True) Or (y <= G71Data_1(i).Dn And Inside = False) Then
                If G71Data_1(i).Dn = G71Data_1(i - 1).Dn Then Continue For  'Temp
                calZ = CSng(do_CalZ(y, i))
                Exit Function
            End If
        Next i
    End Function
    Function do_CalZ(y As Single, i As Short)
        Dim Zn As Single, tanA As Single, Rn As Single, r As Single, c() As Single
        Select Case G71Data_1(i).Gcd
            Case "01", "00"
                If i > 0 Then
                    If G71Data_1(i).Ln = G71Data_1(i - 1).Ln Then
                        Return G71Data_1(i).Ln
                    Else
                        ' Example: from D20 L0 to D40 L-10, tanA = 20 / 2 / -10 = -1 and y = 30
                        ' gives Zn = -10 - 10 / 2 / -1 = -5, halfway along.
                        tanA = (G71Data_1(i).Dn - G71Data_1(i - 1).Dn) / 2 / (G71Data_1(i).Ln - G71Data_1(i - 1).Ln)
                        Zn = G71Data_1(i).Ln - (G71Data_1(i).Dn - y) / 2 / tanA
                        Return Zn
                    End If
                End If
            Case "03", "02"
                ReDim c(3)
                Rn = G71Data_1(i).Rn
                If G71Data_1(i).Gcd = "03" Then
                    c = calC.calCircle(G71Data_1(i - 1).Dn, G71Data_1(i).Dn, G71Data_1(i - 1).Ln, G71Data_1(i).Ln, Rn, 3)
                End If
                If G71Data_1(i).Gcd = "02" Then
                    c = calC.calCircle(G71Data_1(i - 1).Dn, G71Data_1(i).Dn, G71Data_1(i - 1).Ln, G71Data_1(i).Ln, Rn, 2)
                End If
                ' c(0) serves as the centre's Z and c(1) as its radius, so r is the Z distance
                ' from the centre to the arc at radius y / 2; Abs keeps the root real when y / 2
                ' falls just past the circle.
                r = Math.Sqrt(System.Math.Abs(Rn * Rn - (y / 2 - c(1)) ^ 2))
                ' The two G02 tests cover every case, but a G03 arc that fails both tests returns
                ' 0.
                If G71Data_1(i).Gcd = "03" And c(3) <= pi / 2 Then
                    Zn = c(0) + r
                    Return Zn
                End If
                If G71Data_1(i).Gcd = "03" And c(2) >= pi / 2 Then
                    Zn = c(0) - r
                    Return Zn
                End If
                If G71Data_1(i).Gcd = "02" And c(3) >= 3 * pi / 2 Then
                    Zn = c(0) + r
                    Return Zn
                End If
                If G71Data_1(i).Gcd = "02" And c(3) < 3 * pi / 2 Then
                    Zn = c(0) - r
                    Return Zn
                End If
            Case Else
                ' Any other move code shows an error and returns 0.
                MsgBox("精车轨迹代码错误！")
        End Select
        Return Zn
    End Function
End Class
