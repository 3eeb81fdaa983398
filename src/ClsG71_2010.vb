''' <summary>
''' Simulates lathe rough-turning cycles over a finished contour held in G71Data_1, a list of points
''' that each carry a move code, a diameter, a length and an arc radius. runG71 cuts passes stepped
''' in diameter and runG72 cuts passes stepped in length. Each pass drives the shared moveType
''' object one move at a time, by setting its targets and calling main. A pass rapids in, feeds to
''' the contour (found by calZ or calD), follows the contour back to where the previous pass ended
''' through runG71_3 or runG72_3, retracts and rapids out; lastD, lastL and lastReachY carry that
''' end point from pass to pass. In groove mode main first has data_Au add the arc extreme points,
''' then runs runG71 for the envelope, and cutAu cuts each groove with doCutAu.
''' </summary>
Public Class ClsG71_2010

    '变量
    Public U1 As Single   '每次吃刀量
    ''' <summary>
    ''' Step per pass in runG72, used as entered.
    ''' </summary>
    Public W1 As Single   '沿z轴吃刀量
    ''' <summary>
    ''' Retract after each pass; runG71 negates it for inner work, and calD and do_CalZ declare a
    ''' local R1 that hides it.
    ''' </summary>
    Public R1 As Single   '每次涸刀量
    Public U2 As Single   '在x轴的精加工余量
    Public W2 As Single   '在Z轴的精加工余量
    ''' <summary>
    ''' Start diameter; G71 passes rapid in from it, G72 passes rapid back to it, and groove mode
    ''' returns to it at the end.
    ''' </summary>
    Public D0 As Single   '起始点
    ''' <summary>
    ''' Start length; every G71 pass starts at it and rapids back to it.
    ''' </summary>
    Public L0 As Single
    ''' <summary>
    ''' Contour points in order; calD, calZ and the walk routines index into it, and groove mode
    ''' replaces it with the enlarged copy built by data_Au.
    ''' </summary>
    Public G71Data_1() As G71Data  '存储G71_1指令的数据

    ''' <summary>
    ''' Set by runG71 or runG72; read by calZ, runG71_3, runG72_3 and runG71_3Left to choose the
    ''' comparison direction.
    ''' </summary>
    Protected Inside As Boolean '是否为内表面加工
    ''' <summary>
    ''' "71" or "72" picks the cycle in main; main clears it afterwards, so it must be set before
    ''' each call.
    ''' </summary>
    Public runType As String

    ''' <summary>
    ''' Set only by data_Au.
    ''' </summary>
    Private dMax As Single  '先定义一个最大X值, 用于标识凹槽
    ''' <summary>
    ''' 2 marks a peak, 1 a valley, 0 neither; sized and filled by cutAu.
    ''' </summary>
    Private markAu() As Int16  '作为标识位用来标识凹槽
    ''' <summary>
    ''' True selects groove mode in main and makes calZ clamp against dMax.
    ''' </summary>
    Public G71Au As Boolean
    ''' <summary>
    ''' Order matters in groove mode: data_Au must rebuild the contour and set dMax first, and
    ''' runG71 must run before cutAu because it fixes Inside and the signs of U1 and R1 that the
    ''' groove passes reuse.
    ''' </summary>
    Public Sub main()
        If G71Au = True Then
            data_Au()
            Dim newUbound As Int16 = UBound(G71Data_Au)
            ReDim G71Data_1(UBound(G71Data_Au))
            G71Data_1 = G71Data_Au

            runG71()
            cutAu()
            ' Returns to the start point in two rapids, diameter first, then length.
            moveType.Dnext = D0
            moveType.mvType = 0
            moveType.main()
            moveType.Lnext = L0
            moveType.mvType = 0
            moveType.main()
        Else
            If runType = "71" Then
                runG71()
            End If
            If runType = "72" Then
                runG72()
            End If

            ' When a cycle was stopped by reset, G7X on Line_Gsk980 is cleared.
            If reset = True Then
                Line_Gsk980.G7X = 0
            End If
        End If
        runType = ""
    End Sub

#Region " ************************* G71命令 ************************ "
    ''' <summary>
    ''' 0 before the first pass; runG71_3 and runG72_3 read 0 as no previous pass, and doCutAu
    ''' overwrites it with the groove end.
    ''' </summary>
    Public lastReachY As Int16 = 0   '变量用来鉴定走到了G71_1指令的哪一段
    Public reachY As Int16 = 0
    ''' <summary>
    ''' reachYR and lastreachYR serve only the groove entry-wall walk in runG71_3Right.
    ''' </summary>
    Public reachYR As Int16       ' 等于凹槽的终止点
    Public lastreachYR As Int16  '等于凹槽下一段的起始位置
    ''' <summary>
    ''' lastD and lastL hold the previous pass's end point, which each climb returns to.
    ''' </summary>
    Protected lastD As Single   '记录路线
    Protected lastL As Single
    Protected lastR As Single
    ''' <summary>
    ''' Same role for the groove's exit wall, set by doCutAu and runG71_3Left.
    ''' </summary>
    Protected lastD_L As Single
    Protected lastL_L As Single
    ''' <summary>
    ''' runG72_3 keeps point-by-point targets on the first pass and substitutes lastL/lastD only on
    ''' later ones.
    ''' </summary>
    Protected firstCut As Boolean  '判断第一次退刀时则暂停
    Public Sub runG71()
        ' The first contour diameter plus allowance, compared with D0, tells outer turning
        ' (contour below the start) from inner work.
        Dim y As Single = G71Data_1(0).Dn + U2

        moveType.Dnow = D0
        moveType.Lnow = L0

        ' U1 and R1 are negated in place, so a second runG71 call flips them back. With both
        ' entered positive, outer work gets a negative U1 so passes step down in diameter, and a
        ' positive R1 that retracts outward; inner work gets a negative R1 instead.
        If y < D0 Then
            U1 = -1 * U1
            Inside = False
        Else
            R1 = -1 * R1
            Inside = True
        End If

        ' Seeds the first climb target: the contour end length, and the larger of the first pass
        ' diameter and the contour end diameter.
        lastL = G71Data_1(UBound(G71Data_1)).Ln
        If D0 + U1 * 2 >= G71Data_1(UBound(G71Data_1)).Dn Then
            lastD = D0 + U1 * 2
        Else
            lastD = G71Data_1(UBound(G71Data_1)).Dn
        End If

        firstCut = True
        Dim dStart, dEnd, dStep As Single
        ' Example, outer: D0 50, U1 2 (now -2), U2 0.5, first Dn 30 give dStart 45.5 and dStep -4,
        ' so d runs 45.5, 41.5, 37.5, 33.5 and passes cut at d + U2 = 46, 42, 38, 34.
        dStart = D0 + U1 * 2 - U2
        dEnd = G71Data_1(0).Dn
        dStep = U1 * 2
        Dim d, l As Single
        ' Each pass rapids to its diameter at L0, feeds along Z to where that diameter meets the
        ' contour, climbs back along it, retracts by R1 and rapids back to L0.
        For d = dStart To dEnd Step dStep
            moveType.mvType = "00"
            moveType.Dnext = d + U2
            moveType.Lnext = L0
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            moveType.mvType = "01"
            ' calZ gives the contour length at d; W2 keeps the finishing allowance in length.
            moveType.Lnext = calZ(d) + W2
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            ' lastReachY must take the previous pass's reachY before runG71_3 updates it; runG71_3
            ' compares the two to decide how far to walk.
            lastReachY = reachY
            runG71_3(d)

            moveType.mvType = "01"
            moveType.Dnext = moveType.Dnow + R1
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            moveType.mvType = "00"
            moveType.Lnext = L0
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            ' This pass's end becomes the next pass's climb target.
            lastD = d + U2
            lastL = calZ(d) + W2
            firstCut = False
        Next
        ' After the loop d is one step past dEnd, so d - 2·U1 + U2 was the last pass diameter. If
        ' that stayed outside the finish diameter Dn(0) + U2 (outer) or inside it (inner), one
        ' more pass runs at it: in the example d ends at 29.5, the last pass was 34 > 30.5, so a
        ' final pass cuts at 30.5.
        If d - U1 * 2 + U2 > G71Data_1(0).Dn + U2 And Inside = False Or d - U1 * 2 + U2 <= G71Data_1(0).Dn + U2 And Inside = True Then
            ' As in the loop, d is the contour diameter and the pass runs at d + U2.
            d = G71Data_1(0).Dn
            moveType.mvType = "00"
            moveType.Dnext = G71Data_1(0).Dn + U2
            moveType.Lnext = L0
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            moveType.mvType = "01"
            moveType.Lnext = calZ(d) + W2
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            lastReachY = reachY
            runG71_3(d)
            moveType.mvType = "01"
            moveType.Dnext = moveType.Dnow + R1
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            moveType.mvType = "00"
            moveType.Lnext = L0
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            lastD = d + U2
            lastL = calZ(d) + W2
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Facing variant: passes step in length by W1, each rapiding to D0 at the pass length, feeding
    ''' in diameter to calD, following the contour through runG72_3, retracting by R1 in length and
    ''' rapiding back to D0.
    ''' </summary>
    Public Sub runG72()
        Dim y As Single = G71Data_1(0).Ln + W2
        moveType.Dnow = D0
        moveType.Lnow = L0

        ' Inside depends on whether the diameter falls from the first to the last point; unlike
        ' runG71, R1 and W1 keep their entered signs.
        If G71Data_1(0).Dn > G71Data_1(UBound(G71Data_1)).Dn Then
            Inside = False
        Else
            Inside = True
        End If

        firstCut = True
        Dim Lstart, Lend, lStep As Single
        ' Example: L0 0, W1 2, W2 0.3, first Ln -10 give l = -2.3, -4.3, -6.3, -8.3 and passes at
        ' -2, -4, -6, -8; -10.3 is past Lend -9.7.
        Lstart = L0 - W1 - W2
        Lend = y
        lStep = -W1
        Dim l, d As Single
        For l = Lstart To Lend Step lStep
            moveType.mvType = "00"
            moveType.Dnext = D0
            moveType.Lnext = l + W2
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            moveType.mvType = "01"
            moveType.Dnext = calD(l) + U2
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            lastReachY = reachY
            runG72_3(l)
            moveType.mvType = "01"
            moveType.Lnext = moveType.Lnow + R1
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            moveType.mvType = "00"
            moveType.Dnext = D0
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            ' Stored as the next pass's climb target, as in runG71.
            lastL = l + W2
            lastD = calD(l) + U2
            firstCut = False
        Next

    End Sub

    ' 返回表面精加工轨迹上的X坐标（就是第三个命令字中出现的X 第三个程序段的内容）
    Public Function calD(ByVal L As Single) As Single
        ' Lengths beyond the last point clamp to its diameter. Otherwise the first point i with L
        ' <= Ln(i) is solved with point i - 1; a function that never assigns calD returns 0.
        If L > G71Data_1(UBound(G71Data_1)).Ln Then
            calD = G71Data_1(UBound(G71Data_1)).Dn
            Exit Function
        End If
        For i As Int16 = 0 To UBound(G71Data_1)
            If L <= G71Data_1(i).Ln Then
                Select Case G71Data_1(i).Gcd
                    Case "00", "01"
                        If i > 0 Then
                            ' A segment with no length change cannot be solved for L, so it is
                            ' skipped.
                            If (G71Data_1(i).Ln = G71Data_1(i - 1).Ln) Then
                                Continue For
                            End If
                            If G71Data_1(i).Dn = G71Data_1(i - 1).Dn Then
                                Return G71Data_1(i).Dn
                            End If
                            ' k is the radius change per unit length, and ×2 turns it back into
                            ' diameter. Example: points (Dn 20, Ln 0) and (Dn 30, Ln 10) with L 4
                            ' give k 0.5 and 30 - 6·0.5·2 = 24.
                            Dim k As Single = ((G71Data_1(i).Dn - G71Data_1(i - 1).Dn) / 2) / (G71Data_1(i).Ln - G71Data_1(i - 1).Ln)
                            calD = G71Data_1(i).Dn - (G71Data_1(i).Ln - L) * k * 2
                            Exit Function
                        End If
                    Case "03", "02"
                        Dim circle(3) As Single
                        Dim Rc, R1, X, L1, L2 As Single
                        Rc = G71Data_1(i).Rn
                        If G71Data_1(i).Gcd = "03" Then
                            ' Judged by how the results are used, circle(0) is the centre's
                            ' length, circle(1) its radius coordinate (half a diameter), circle(2)
                            ' and circle(3) the start and end angles.
                            circle = calC.calCircle(G71Data_1(i - 1).Dn, G71Data_1(i).Dn, G71Data_1(i - 1).Ln, G71Data_1(i).Ln, Rc, 3)
                        End If
                        If G71Data_1(i).Gcd = "02" Then
                            circle = calC.calCircle(G71Data_1(i - 1).Dn, G71Data_1(i).Dn, G71Data_1(i - 1).Ln, G71Data_1(i).Ln, Rc, 2)
                        End If
                        ' This local R1 is the arc's radial offset from the centre at length L;
                        ' Abs keeps the root real if L falls outside the circle.
                        R1 = Math.Sqrt(Math.Abs(Rc * Rc - (L - circle(0)) ^ 2))
                        ' Writes the arc angles into the shared moveType as a side effect.
                        moveType.startA = circle(2)
                        moveType.endA = circle(3)

                        ' The lower half (centre minus offset) is taken for a G03 arc starting at
                        ' or past 90 degrees, the upper half for a G02 arc starting at or below 90
                        ' degrees or ending at or above it; ×2 converts to diameter. When no
                        ' branch matches, the scan moves on.
                        If G71Data_1(i).Gcd = "03" And moveType.startA >= pi / 2 Then
                            calD = (circle(1) - R1) * 2
                            Exit Function
                        ElseIf G71Data_1(i).Gcd = "02" And moveType.startA <= pi / 2 Then
                            calD = (circle(1) + R1) * 2
                            Exit Function
                        ElseIf G71Data_1(i).Gcd = "02" And moveType.endA >= pi / 2 Then
                            calD = (circle(1) + R1) * 2
                            Exit Function
                        End If
                End Select
            End If
        Next
    End Function

    ''' <summary>
    ''' Inverse of calD: the length on the contour at diameter y. Tests start at index 1 because the
    ''' segment ending at point i is solved with point i - 1. Flat segments are skipped because any
    ''' length fits them. A diameter beyond the contour gives its last length; callers add W2.
    ''' </summary>
    Public Function calZ(ByVal y As Single) As Single
        ' In groove mode the contour rises and falls, so only diameters above its peak dMax go to
        ' the end; otherwise a diameter past the last point on the cutting side does.
        If G71Au = True Then
            If y > dMax Then
                calZ = G71Data_1(UBound(G71Data_1)).Ln
                Exit Function
            End If
        Else
            If (y < G71Data_1(UBound(G71Data_1)).Dn And Inside = True) Or (y > G71Data_1(UBound(G71Data_1)).Dn And Inside = False) Then
                calZ = G71Data_1(UBound(G71Data_1)).Ln
                Exit Function
            End If
        End If

        For i As Int16 = 1 To UBound(G71Data_1)
            ' The first point beyond y on the stock side (above y outside, at or below inside)
            ' closes the segment that y crosses.
            If (y >= G71Data_1(i).Dn And Inside = True) Or (y < G71Data_1(i).Dn And Inside = False) Then
                If (G71Data_1(i).Dn = G71Data_1(i - 1).Dn) Then
                    Continue For
                End If
                ' do_CalZ returns an untyped value that is converted to Single here.
                calZ = do_CalZ(y, i)
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Solves segment i (point i - 1 to point i) for the length at diameter y. It declares no
    ''' return type, so it returns Object for callers to convert. A point with no code is taken as
    ''' 01, and that value is written back into G71Data_1.
    ''' </summary>
    Public Function do_CalZ(ByVal y As Single, ByVal i As Int16)
        If G71Data_1(i).Gcd Is Nothing Then
            G71Data_1(i).Gcd = "01"
        End If
        Select Case G71Data_1(i).Gcd
            Case "00", "01"
                If i > 0 Then
                    ' A vertical segment gives its end length for any y.
                    If G71Data_1(i).Ln = G71Data_1(i - 1).Ln Then
                        Return G71Data_1(i).Ln
                    End If
                    ' Inverse of calD's interpolation: with points (Dn 20, Ln 0) and (Dn 30, Ln
                    ' 10), y 24 gives k 0.5 and 10 - 3/0.5 = 4.
                    Dim k As Single = ((G71Data_1(i).Dn - G71Data_1(i - 1).Dn) / 2) / (G71Data_1(i).Ln - G71Data_1(i - 1).Ln)
                    do_CalZ = G71Data_1(i).Ln - ((G71Data_1(i).Dn - y) / 2) / k
                    Exit Function
                End If
            Case "03", "02"
                Dim circle(3) As Single
                Dim Rc, R1, X, L1, L2 As Single
                Rc = G71Data_1(i).Rn
                If G71Data_1(i).Gcd = "03" Then
                    circle = calC.calCircle(G71Data_1(i - 1).Dn, G71Data_1(i).Dn, G71Data_1(i - 1).Ln, G71Data_1(i).Ln, Rc, 3)
                End If
                If G71Data_1(i).Gcd = "02" Then
                    circle = calC.calCircle(G71Data_1(i - 1).Dn, G71Data_1(i).Dn, G71Data_1(i - 1).Ln, G71Data_1(i).Ln, Rc, 2)
                End If
                ' Here the local R1 is the arc's offset along the length axis at radius y/2.
                R1 = Math.Sqrt(Math.Abs(Rc * Rc - (y / 2 - circle(1)) ^ 2))
                ' The end angle, shifted by 0.0013, picks the side of the centre: G03 ending at or
                ' below 90 degrees takes centre + offset, above it centre - offset; G02 ending
                ' below 270 degrees takes centre - offset, otherwise centre + offset.
                If G71Data_1(i).Gcd = "03" And ((circle(3) - 0.0013) <= pi / 2) Then
                    do_CalZ = circle(0) + R1
                    Exit Function
                ElseIf G71Data_1(i).Gcd = "03" And ((circle(3) - 0.0013) >= pi / 2) Then
                    do_CalZ = circle(0) - R1
                    Exit Function
                ElseIf G71Data_1(i).Gcd = "02" And ((circle(3) + 0.0013) < (3 * pi / 2)) Then
                    do_CalZ = circle(0) - R1
                    Exit Function
                ElseIf G71Data_1(i).Gcd = "02" And (circle(3) + 0.0013) >= (3 * pi / 2) Then
                    do_CalZ = circle(0) + R1
                    Exit Function
                End If
                Exit Function
            Case Else
                ' Other codes raise a message and leave the result Nothing, which reads as 0 once
                ' converted to Single.
                MsgBox("精车轨迹代码错误！只允许使用G00、G01、G02、G03。")
        End Select

    End Function

    ''' <summary>
    ''' Walks back along the contour from where this pass met it (reachY) to where the previous pass
    ''' met it (lastReachY), with allowances added. A single-segment move here is not followed by a
    ''' reset check; the caller's next check catches it.
    ''' </summary>
    Private Sub runG71_3(ByVal y As Single)
        For i As Int16 = 0 To UBound(G71Data_1)
            ' reachY becomes the first point beyond y on the stock side. If none matches and
            ' reachY is still 0, it becomes the last index and the climb is skipped.
            If (y >= G71Data_1(i).Dn And Inside = True) Or (y < G71Data_1(i).Dn And Inside = False) Then
                reachY = i
                Exit For
            Else
                If i = UBound(G71Data_1) And reachY = 0 Then
                    reachY = UBound(G71Data_1)
                    Exit Sub
                End If
            End If
        Next
        ' With no previous pass, the climb runs to the contour end, and if this pass also met the
        ' contour there, the target is the end point itself.
        If lastReachY = 0 Then
            lastReachY = UBound(G71Data_1)
            If reachY = UBound(G71Data_1) Then
                lastL = G71Data_1(reachY).Ln
                lastD = G71Data_1(reachY).Dn
            End If
        End If
        ' Same segment as last pass: one move along it, using its code and radius, to the previous
        ' pass's end point.
        If reachY = lastReachY Then
            moveType.mvType = G71Data_1(reachY).Gcd
            moveType.Lnext = lastL
            moveType.Dnext = lastD
            moveType.Rc = G71Data_1(reachY).Rn
            moveType.main()
            Return
        Else
            For i As Int16 = reachY To lastReachY
                ' Points on the stock side of the reach point are followed; the first point that
                ' dips past it ends the climb with a feed along Z at the current diameter to the
                ' contour.
                If (G71Data_1(i).Dn >= G71Data_1(reachY).Dn And Inside = False) Or (G71Data_1(i).Dn <= G71Data_1(reachY).Dn And Inside = True) Then
                    moveType.mvType = G71Data_1(i).Gcd
                    moveType.Lnext = G71Data_1(i).Ln + W2
                    moveType.Dnext = G71Data_1(i).Dn + U2
                    moveType.Rc = G71Data_1(i).Rn
                    moveType.main()
                    If reset = True Then
                        Exit Sub
                    End If
                Else
                    moveType.mvType = 1
                    moveType.Dnext = moveType.Dnow
                    moveType.Lnext = calZ(moveType.Dnow)
                    moveType.main()
                    If reset = True Then
                        Exit Sub
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Length-axis counterpart of runG71_3: reachY is the first point past y in length on the
    ''' cutting side. If none matches, reachY keeps its previous value.
    ''' </summary>
    Private Sub runG72_3(ByVal y As Single)
        For i As Int16 = 0 To UBound(G71Data_1)
            If (y >= G71Data_1(i).Ln And Inside = True) Or (y <= G71Data_1(i).Ln And Inside = False) Then
                reachY = i
                Exit For
            End If
        Next
        If lastReachY = 0 Then
            lastReachY = UBound(G71Data_1)
            If reachY = UBound(G71Data_1) Then
                lastL = G71Data_1(reachY).Ln
                lastD = G71Data_1(reachY).Dn
            End If
        End If

        If reachY = lastReachY Then
            moveType.mvType = G71Data_1(reachY).Gcd
            moveType.Lnext = lastL
            moveType.Dnext = lastD
            moveType.Rc = G71Data_1(reachY).Rn
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
        Else
            For i As Int16 = reachY To lastReachY
                moveType.mvType = G71Data_1(i).Gcd
                moveType.Lnext = G71Data_1(i).Ln + W2
                moveType.Dnext = G71Data_1(i).Dn + U2
                moveType.Rc = G71Data_1(i).Rn
                If i = lastReachY And firstCut = False Then    '代表加工从终点爬回起点, 因为回抬所以Lnext循环的时候限定不到那个位置
                    moveType.mvType = G71Data_1(i).Gcd
                    moveType.Lnext = lastL
                    moveType.Dnext = lastD
                    moveType.Rc = G71Data_1(i).Rn
                End If
                moveType.main()
                If reset = True Then
                    Exit Sub
                End If
            Next
        End If

    End Sub

#End Region
    ''' <summary>
    ''' For each arc that passes the length of its own centre, adds a point at the arc's extreme
    ''' diameter, the top for G03 and the bottom for G02. The groove logic then sees the arc's real
    ''' peak or valley, not only its end points.
    ''' </summary>
    Public Sub data_Au()
        ' The assignment shares G71Data_1's array; the first ReDim Preserve allocates a larger
        ' one, so later inserts leave G71Data_1 unchanged while it is scanned.
        G71Data_Au = G71Data_1
        Dim lastU As Int16 = UBound(G71Data_Au)
        Dim circle(3) As Single
        Dim Num As Int16 = 0
        For i As Int16 = 0 To UBound(G71Data_1)
            If G71Data_1(i).Gcd = "03" Then
                Dim iDn As Single = G71Data_1(i - 1).Dn
                Dim jDn As Single = G71Data_1(i).Dn
                Dim iLn As Single = G71Data_1(i - 1).Ln
                Dim jLn As Single = G71Data_1(i).Ln
                Dim Ri As Single = G71Data_1(i).Rn

                circle = calC.calCircle(iDn, jDn, iLn, jLn, Ri, 3)
                ' The arc spans its centre's length when that length lies between the previous
                ' point's and this point's.
                If G71Data_1(i).Ln < circle(0) And G71Data_1(i - 1).Ln > circle(0) Then
                    ReDim Preserve G71Data_Au(lastU + 1)

                    ' Num is point i's slot in G71Data_Au, one ahead for each earlier insert.
                    ' Shifting down to Num moves point i up a slot, and the new point goes in just
                    ' before it, keeping point i's code and radius. Example: five points with the
                    ' arc at i = 2 become six, the extreme at index 2 and old point 2 at index 3.
                    Num += 1
                    For j As Int16 = UBound(G71Data_Au) To Num Step -1
                        G71Data_Au(j) = G71Data_Au(j - 1)
                    Next
                    ' (centre radius + R) × 2 is the arc's top diameter.
                    G71Data_Au(Num - 1).Dn = (circle(1) + Ri) * 2
                    G71Data_Au(Num - 1).Ln = circle(0)
                    lastU = UBound(G71Data_Au)
                End If
            End If
            If G71Data_1(i).Gcd = "02" Then
                Dim iDn As Single = G71Data_1(i - 1).Dn
                Dim jDn As Single = G71Data_1(i).Dn
                Dim iLn As Single = G71Data_1(i - 1).Ln
                Dim jLn As Single = G71Data_1(i).Ln
                Dim Ri As Single = G71Data_1(i).Rn

                circle = calC.calCircle(iDn, jDn, iLn, jLn, Ri, 2)
                ' G02 also needs the previous point at least a tenth of the radius past the
                ' centre's length.
                If G71Data_1(i).Ln < circle(0) And G71Data_1(i - 1).Ln > circle(0) + (0.1 * G71Data_1(i).Rn) Then
                    ReDim Preserve G71Data_Au(lastU + 1)

                    Num += 1
                    For j As Int16 = UBound(G71Data_Au) To Num Step -1
                        G71Data_Au(j) = G71Data_Au(j - 1)
                    Next
                    ' (centre radius - R) × 2 is the arc's bottom diameter.
                    G71Data_Au(Num - 1).Dn = (circle(1) - Ri) * 2
                    G71Data_Au(Num - 1).Ln = circle(0)
                    lastU = UBound(G71Data_Au)
                End If
            End If
            ' Advances Num with i so it keeps pointing at point i's slot.
            Num += 1
        Next
        ' dMax ends as the largest diameter of the contour: Dn 20, 30, 25, 28, 26 gives 30. calZ
        ' and calZ_Au send any diameter above it to the contour end.
        For i As Int16 = 0 To UBound(G71Data_Au)
            If i = 0 Then
                dMax = G71Data_Au(i).Dn
            ElseIf G71Data_Au(i).Dn > dMax Then
                dMax = G71Data_Au(i).Dn
            End If
        Next
        ReDim G71Data_1(UBound(G71Data_Au))
        G71Data_1 = G71Data_Au
    End Sub

    ''' <summary>
    ''' Contour for groove mode: G71Data_1 plus the arc extreme points, built by data_Au and copied
    ''' back into G71Data_1.
    ''' </summary>
    Friend G71Data_Au() As G71Data     '使用者输入的G71命令
    ''' <summary>
    ''' Marks interior points as peaks or valleys, then for each peak finds where its groove closes
    ''' and cuts it. Example: Dn 20, 30, 25, 28, 26, 32 give peaks at 1 and 3 and valleys at 2 and
    ''' 4. Peak 1 closes at 5 (first Dn ≥ 30), and its highest valley is 26 at 4, so doCutAu(1, 5,
    ''' 26, 4) runs; peak 3 gives doCutAu(3, 5, 26, 4).
    ''' </summary>
    Public Sub cutAu()
        ReDim markAu(UBound(G71Data_1))

        Dim maxD As Single
        For k As Int16 = 1 To UBound(G71Data_1) - 1
            If G71Data_1(k).Dn > G71Data_1(k + 1).Dn And G71Data_1(k).Dn >= G71Data_1(k - 1).Dn Then
                markAu(k) = 2
                maxD = G71Data_1(k).Dn
            End If
            If G71Data_1(k).Dn < G71Data_1(k + 1).Dn And G71Data_1(k).Dn < G71Data_1(k - 1).Dn Then
                markAu(k) = 1
            End If
            ' A point that rises next and ties with or falls from the previous one is also a
            ' valley when it lies below the latest peak maxD.
            If G71Data_1(k).Dn < G71Data_1(k + 1).Dn And G71Data_1(k).Dn <= G71Data_1(k - 1).Dn Then
                If maxD > G71Data_1(k).Dn Then
                    markAu(k) = 1
                End If
            End If
        Next

        Dim begin, i, j As Int16
        Dim end0 As Int16
        Dim minD As Single
        Dim j2 As Int16
        Dim D_min As Single
        For i = 0 To UBound(G71Data_1)
            If markAu(i) = 2 Then
                begin = i
                For n As Int16 = i + 1 To UBound(G71Data_1)
                    If G71Data_1(n).Dn >= G71Data_1(i).Dn Then
                        end0 = n
                        Exit For
                    End If
                Next
                ' With no later point as high as the peak, the groove runs to the contour end.
                If end0 = 0 Then
                    end0 = UBound(G71Data_1)
                End If
                minD = 0
                ' minD ends as the largest diameter among the valleys inside the groove, and j2 as
                ' its index.
                For j = begin + 1 To end0 - 1
                    If markAu(j) = 1 Then
                        D_min = G71Data_1(j).Dn
                    End If
                    If markAu(j) = 1 And D_min > minD Then
                        minD = D_min
                        j2 = j
                    End If
                Next
                ' Without a valley, the last point in the groove with a positive diameter is used.
                If minD = 0 And j2 = 0 Then
                    For n As Int16 = begin + 1 To end0
                        D_min = G71Data_1(n).Dn
                        If D_min > 0 Then
                            minD = D_min
                            j2 = n
                        End If
                    Next
                End If
                doCutAu(begin, end0, minD, j2)
                ' Cleared so the next peak searches fresh; end0 = 0 means not found.
                begin = 0
                end0 = 0
                minD = 0
                j2 = 0
            End If
            If reset = True Then
                Line_Gsk980.G7X = 0
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Cuts one groove from the peak at beginAu, stepping by 2·U1 (sign already set by runG71)
    ''' toward minD. Each pass descends the entry wall (runG71_3Right), feeds along Z to the exit
    ''' wall (calZ_Au), climbs the exit wall to the previous crossing (runG71_3Left) and rapids back
    ''' to this pass's entry-wall point.
    ''' </summary>
    Private Sub doCutAu(ByVal beginAu As Int16, ByVal endAu As Int16, ByVal minD As Single, ByVal minDNum As Int16)
        moveType.Dnext = G71Data_1(beginAu).Dn + U2
        moveType.mvType = 0
        moveType.main()

        moveType.Lnext = G71Data_1(beginAu).Ln
        moveType.mvType = 0
        moveType.main()

        ' Seeds the walks: the entry wall starts one point after the peak, and the exit wall's
        ' first target is the groove end with the diameter allowance.
        lastreachYR = beginAu + 1
        lastReachY = endAu
        lastD_L = G71Data_1(endAu).Dn + U2
        lastL_L = G71Data_1(endAu).Ln

        ' The local D0 hides the class field; D0 and D1 save the entry-wall point to return to, D1
        ' holding a length.
        Dim D, D0, D1 As Single  ' 右侧刀的行程
        For D = moveType.Dnow + U1 * 2 To minD Step U1 * 2
            runG71_3Right(D, beginAu, minDNum)
            If reset = True Then
                Exit Sub
            End If
            lastD = moveType.Dnow
            lastL = moveType.Lnow

            D0 = moveType.Dnow
            D1 = moveType.Lnow
            moveType.mvType = 0
            moveType.Lnext = calZ_Au(D, minDNum, endAu)
            ' mvType 0 is overwritten before main, so the crossing is a feed.
            moveType.mvType = 1
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            Dim D2, D3 As Single
            D2 = moveType.Dnow
            D3 = moveType.Lnow
            runG71_3Left(D, minDNum, endAu)
            If reset = True Then
                Exit Sub
            End If
            ' The crossing point becomes the next pass's climb target on the exit wall.
            lastD_L = D2
            lastL_L = D3
            moveType.Lnext = D1
            moveType.Dnext = D0
            moveType.mvType = 0
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Exit-wall counterpart of runG71_3, limited to points beginI..endI, climbing to
    ''' lastD_L/lastL_L and storing where it stops. A point that dips below the reach point gets a
    ''' feed along Z to calZ at the current diameter, and the walk then continues.
    ''' </summary>
    Private Sub runG71_3Left(ByVal y As Single, ByVal beginI As Int16, ByVal endI As Int16)
        For i As Int16 = beginI To endI
            If (y >= G71Data_1(i).Dn And Inside = True) Or (y <= G71Data_1(i).Dn And Inside = False) Then
                reachY = i
                Exit For
            Else
                If i = UBound(G71Data_1) Then
                    reachY = UBound(G71Data_1)
                    Exit Sub
                End If
            End If
        Next
        If lastReachY = 0 Then
            lastReachY = UBound(G71Data_1)
            If reachY = UBound(G71Data_1) Then
                lastL = G71Data_1(reachY).Ln
                lastD = G71Data_1(reachY).Dn
            End If
        End If
        If reachY = lastReachY Then
            moveType.mvType = G71Data_1(reachY).Gcd
            moveType.Dnext = lastD_L
            moveType.Lnext = lastL_L
            moveType.Rc = G71Data_1(reachY).Rn
            moveType.main()
            If reset = True Then
                Exit Sub
            End If
            lastD_L = moveType.Dnow
            lastL_L = moveType.Lnow
            Exit Sub
        Else
            For i As Int16 = reachY To lastReachY
                If (G71Data_1(i).Dn >= G71Data_1(reachY).Dn And Inside = False) Or (G71Data_1(i).Dn <= G71Data_1(reachY).Dn And Inside = True) Then

                    moveType.mvType = G71Data_1(i).Gcd
                    moveType.Lnext = G71Data_1(i).Ln + W2
                    moveType.Dnext = G71Data_1(i).Dn + U2
                    moveType.Rc = G71Data_1(i).Rn
                    If i = lastReachY Then    '代表加工从终点爬回起点, 因为回抬所以Lnext循环的时候限定不到那个位置
                        moveType.mvType = G71Data_1(i).Gcd
                        moveType.Lnext = lastL_L
                        moveType.Dnext = lastD_L
                        moveType.Rc = G71Data_1(i).Rn
                    End If
                    moveType.main()
                    If reset = True Then
                        Exit Sub
                    End If
                Else
                    moveType.mvType = 1
                    moveType.Dnext = moveType.Dnow

                    moveType.Lnext = calZ(moveType.Dnow)
                    moveType.main()
                    If reset = True Then
                        Exit Sub
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Descends the entry wall: reachYR is the first point in beginI..endI at or below y,
    ''' regardless of Inside. On the same segment as last pass it makes one move to y + U2;
    ''' otherwise it walks lastreachYR to reachYR, ending at the pass depth, and stores reachYR. If
    ''' nothing matches, reachYR keeps its old value.
    ''' </summary>
    Private Sub runG71_3Right(ByVal y As Single, ByVal beginI As Int16, ByVal endI As Int16)
        For i As Int16 = beginI To endI
            If y >= G71Data_1(i).Dn Then
                reachYR = i
                Exit For
            End If
        Next
        If reachYR = lastreachYR Then
            moveType.mvType = G71Data_1(reachYR).Gcd
            moveType.Lnext = calZ_AuRight(y, beginI, endI)
            moveType.Dnext = y + U2
            moveType.Rc = G71Data_1(reachYR).Rn
            moveType.main()

            If reset = True Then
                Exit Sub
            End If
        Else
            For i As Int16 = lastreachYR To reachYR
                If i = reachYR Then
                    moveType.mvType = G71Data_1(i).Gcd
                    moveType.Lnext = calZ_AuRight(y, beginI, endI)
                    moveType.Dnext = y + U2
                    moveType.Rc = G71Data_1(i).Rn
                Else
                    moveType.mvType = G71Data_1(i).Gcd
                    ' Intermediate wall points take U2 but not W2.
                    moveType.Lnext = G71Data_1(i).Ln
                    moveType.Dnext = G71Data_1(i).Dn + U2
                    moveType.Rc = G71Data_1(i).Rn
                End If

                moveType.main()

                If reset = True Then
                    Exit Sub
                End If
            Next
            lastreachYR = reachYR
        End If
    End Sub

    ''' <summary>
    ''' Length where diameter y meets the entry wall: scanning back from endI, the first point at or
    ''' above y and the point after it form the segment passed to do_CalZ, with flat pairs skipped.
    ''' It returns 0 when nothing matches.
    ''' </summary>
    Public Function calZ_AuRight(ByVal y As Single, ByVal beginI As Int16, ByVal endI As Int16) As Single
        For k As Int16 = endI To beginI Step -1
            If y <= G71Data_1(k).Dn Then
                If G71Data_1(k + 1).Dn = G71Data_1(k).Dn Then
                    Continue For
                End If
                calZ_AuRight = do_CalZ(y, k + 1)
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Length where diameter y meets the exit wall. Diameters above dMax go to the contour end plus
    ''' W2, and those above point endI go to its length. Otherwise the scan runs from the
    ''' lower-diameter end of the range to the higher, and the first point at or above y, with its
    ''' predecessor in the list, gives the segment.
    ''' </summary>
    Public Function calZ_Au(ByVal y As Single, ByVal beginI As Int16, ByVal endI As Int16) As Single
        If y > dMax Then
            calZ_Au = G71Data_1(UBound(G71Data_1)).Ln + W2
            Exit Function
        End If

        Dim b, i As Int16
        Dim step0 As Int16  '步长
        If G71Data_1(endI).Dn > G71Data_1(beginI).Dn Then
            i = beginI
            b = endI
            step0 = 1
        Else
            i = endI
            b = beginI
            step0 = -1
        End If

        If y > G71Data_1(endI).Dn Then
            calZ_Au = G71Data_1(endI).Ln
            Exit Function
        End If
        For k As Int16 = i To b Step step0
            If y <= G71Data_1(k).Dn Then
                If G71Data_1(k).Dn = G71Data_1(k - 1).Dn Then
                    Continue For
                End If
                calZ_Au = do_CalZ(y, k)
                Exit Function
            End If
        Next
    End Function


    ''' <summary>
    ''' One contour point: Gcd is the move code reaching it (00 to 03), Dn a diameter and Ln a
    ''' length, as calD's radius-to-diameter doubling shows, and Rn the arc radius for 02 and 03.
    ''' </summary>
    Structure G71Data
        Dim Gcd As String
        Dim Dn As Single
        Dim Ln As Single
        Dim Rn As Single
    End Structure
End Class
