''' <summary>
''' Simulates a lathe rough-turning cycle. main reads the current program line's address words and
''' parses the blocks between the P and Q labels into G71Data_1. It then drives moveType with rapid
''' ("00") and feed ("01") moves. runG71 steps the diameter by twice U1 toward the contour start;
''' each pass feeds in to calZ, traces the contour back to the previous pass's entry point with
''' runG71_3, retracts by R1 and returns to the start Z. With the E word, data_Au first inserts arc
''' extreme points, and after roughing cutAu cuts each pocket, with runG71_3Right following its
''' entry wall and runG71_3Left its exit wall. Index and position fields carry state from pass to
''' pass, and checks of reset after moves abandon the cycle.
''' </summary>
Public Class ClsG71_Hnc
    Inherits ClsG71

    ''' <summary>
    ''' Set by main according to whether the allowance came with E (True) or X (False); when True,
    ''' main runs data_Au and cutAu, and calZ uses the dMax test.
    ''' </summary>
    Public G71Au As Boolean                 '隐藏刀具、凹槽、精车标记
    ''' <summary>
    ''' runG71 copies this into lastReachY before each runG71_3 call, so the pair brackets the
    ''' contour points between this pass and the previous one.
    ''' </summary>
    Public reachY As Short = 0                '准备切削的下一转折点的下标,若以后进刀转折点与前一转折点相同，
    Public lastReachY As Short = 0          '以前一个为基准用轴i点定位方式加工(M/C标准)。
    ''' <summary>
    ''' Used by runG71_3Right: the entry-wall index reached on the current pocket pass and on the
    ''' previous one.
    ''' </summary>
    Public reachYR As Short    '左凹槽右侧下个精加工点的下标
    Public lastreachYR As Short  '右侧起点的下标
    '每次对刀切削前一次瞬时转移值,source(0)、转移坐标原点Z;source(1)、转移坐标原点X
    Protected lastD As Single
    ''' <summary>
    ''' With lastD, the previous roughing pass's entry point (X includes U2, Z includes W2);
    ''' runG71_3 ends on it when the index has not changed.
    ''' </summary>
    Protected lastL As Single
    Protected lastR As Single

    ''' <summary>
    ''' Exit-wall target for runG71_3Left; doCutAu seeds it with the pocket end point, then sets it
    ''' to each pass's left start point.
    ''' </summary>
    Protected lastD_L As Single
    Protected lastL_L As Single        '下凹槽左端点 X Z

    Protected firstCut As Boolean

#Region "G71.1"
    ''' <summary>
    ''' Working copy of the contour that data_Au extends with arc extreme points.
    ''' </summary>
    Dim G71Data_Au() As G71Data '用于隐藏刀-----G71.1
    ''' <summary>
    ''' Largest diameter after data_Au; calZ and calZ_Au treat any y above it as past the part and
    ''' return the last Z.
    ''' </summary>
    Dim dMax As Single


    ''' <summary>
    ''' Sized by cutAu to match G71Data_1: 2 marks a point where the contour starts to descend, 1 a
    ''' valley, 0 anything else.
    ''' </summary>
    Dim markAu() As Short                              'G71.1 标识下凹槽的起点、凸起点、终点、转折点
#End Region


    Sub New()

    End Sub

    ''' <summary>
    ''' Each space-separated token is an address letter plus a value, e.g. "U1.5" sets U1 to 1.5;
    ''' tokens with other letters are ignored.
    ''' </summary>
    Public Overrides Sub main() 'G71-----------One

        '存储用户按钮输入数据
        Dim A() As String
        Dim line As String
        Dim line0() As String
        Dim i As Short
        A = Split(frmMain.frmPrg1.prgLns(frmMain.frmPrg1.runNumber), " ")

        D0 = moveType.Dnow '定义当前坐标
        L0 = moveType.Lnow


        For i = 0 To UBound(A)

            line = A(i).Substring(1)

            Select Case A(i).Chars(0)

                Case "U"
                    U1 = CSng(line)
                Case "W"
                    W1 = CSng(line)
                Case "X" '::No因为程序起点不一定在毛坯直径上所以要有这两行以用来与第一程序段的起点D比较    Pnow(其实是最高转折点和最低转折点比较)
                    U2 = CSng(line)
                    G71Au = False
                Case "E" '***************G71.1
                    U2 = CSng(line)
                    G71Au = True
                Case "Z"
                    W2 = CSng(line)
                Case "R"
                    R1 = CSng(line)
                Case "P"
                    Pn = "N" + line
                Case "Q"
                    Qn = "N" + line
                Case "F"
                    moveType.Fm0 = CSng(line)
                Case Else


            End Select

        Next
        '读入G71程序段行数据
        startN = findN(Pn)
        endN = findN(Qn)

        ReDim G71Data_1(endN - startN)
        line0 = frmMain.frmPrg1.prgLns

        ReDim G71Data_1((endN - startN))
        Dim oneLine As New lineCode

        ' One lineCode object is reused for every block; index 0 of G71Data_1 is the P block, and
        ' the last index is the Q block.
        For i = startN To endN
            oneLine.cmdLine = line0(i)
            oneLine.main()
            G71Data_1(i - startN).Gcd = oneLine.GM
            G71Data_1(i - startN).Dn = oneLine.D
            G71Data_1(i - startN).Ln = oneLine.L
            G71Data_1(i - startN).Rn = oneLine.R

            ' The P block may omit an axis: for G72 a zero X takes the start X, and for G71 a zero
            ' Z takes the start Z, so the first contour point is defined.
            If i = startN Then
                If line_HncNew.G7X = 72 And G71Data_1(i - startN).Dn = 0 Then
                    G71Data_1(i - startN).Dn = D0
                End If

                If line_HncNew.G7X = 71 And G71Data_1(i - startN).Ln = 0 Then
                    G71Data_1(i - startN).Ln = L0
                End If

            End If

        Next

        ' data_Au replaces G71Data_1 with the extended contour before roughing, so runG71 and
        ' cutAu both work on the inserted extreme points.
        If G71Au Then


            data_Au()

            Dim endI As Short
            endI = UBound(G71Data_Au)

            ReDim G71Data_1(UBound(G71Data_Au))


            G71Data_1 = G71Data_Au
            runG71() '对刀、粗车---------------------***************************************

            cutAu()


            '回到起点
            moveType.Dnext = D0
            moveType.mvType = 0
            moveType.main()

            moveType.Lnext = L0
            moveType.mvType = 0
            moveType.main()


        Else
            runG71()
            ' On this path reset zeroes Line_Gsk980.G7X here; on the pocket path cutAu does it.
            If reset Then
                Line_Gsk980.G7X = 0
                Exit Sub
            End If

        End If


    End Sub
    ''' <summary>
    ''' Roughing passes: rapid to the pass diameter, feed in along Z, follow the contour, retract in
    ''' X by R1, then rapid back to L0.
    ''' </summary>
    Public Overrides Sub runG71()


        '对刀、粗车

        Dim X As Single
        X = G71Data_1(0).Dn + U2 '粗车进刀点或切削终止点右进
        moveType.Dnow = D0
        moveType.Lnow = L0
        ' Outside turning when the first finished diameter plus allowance is below the start X: U1
        ' turns negative so the passes step downward. Example: D0 50, first Dn 20 and U2 0.5 give
        ' 20.5 < 50, so U1 = 2 becomes -2. Otherwise R1 is negated.
        If X < D0 Then
            U1 = -1 * U1
            Inside = False      '右进刀
        Else

            R1 = -1 * R1
            Inside = True
        End If

        '让首行赋值为首行坐标需要
        lastL = G71Data_1(UBound(G71Data_1)).Ln

        ' lastD is the larger of the first pass diameter and the last contour X; runG71_3 may
        ' replace both values on the first pass.
        If D0 + U1 * 2 >= G71Data_1(UBound(G71Data_1)).Dn Then
            lastD = D0 + U1 * 2
        Else
            lastD = G71Data_1(UBound(G71Data_1)).Dn
        End If

        firstCut = True
        Dim D1 As Single '当前转折点下标
        Dim D0_1 As Single

        ' D1 is the contour diameter; the tool runs at D1+U2. With D0 50, U1 -2, U2 0.5 and a
        ' first Dn of 20, D1 takes 45.5, 41.5, 37.5, 33.5, 29.5, 25.5 and 21.5, and the loop stops
        ' before 17.5.
        For D1 = D0 + U1 * 2 - U2 To G71Data_1(0).Dn Step U1 * 2

            '*******************************************************************************
            '对刀、粗车1--进刀

            moveType.mvType = "00" '「指令」模式
            moveType.Dnext = D1 + U2  '下一粗车进刀点右进刀
            moveType.Lnext = L0
            moveType.main()
            If reset Then Exit Sub
            '对刀、粗车2--进刀  
            moveType.mvType = "01" '加工模式
            moveType.Lnext = calZ(D1) + W2  '下一粗车进刀点下刀
            moveType.main()
            If reset Then Exit Sub
            ' Saves the previous pass's index before runG71_3 overwrites reachY.
            lastReachY = reachY
            runG71_3(D1) '当前为顺时针从轴的-方向看路径，前一位在后一位右侧

            '对刀、粗车3--切削  
            moveType.mvType = "01" '加工模式
            ' Retract in X by R1, whose sign was set above to match the cutting side.
            moveType.Dnext = moveType.Dnow + R1 '进刀量左进加工，即退到左移坐标系,
            'it means if the pn point on the mechane path
            moveType.main()
            If reset Then Exit Sub
            '对刀、粗车4--退刀  
            moveType.mvType = "00" '定位模式
            moveType.Lnext = L0 '下一粗车退刀点退,即设置安全点
            moveType.main()
            If reset Then Exit Sub

            ' Records this pass's entry point as the end target for the next pass's runG71_3.
            lastD = D1 + U2
            lastL = calZ(D1) + W2
            firstCut = False
        Next


        ' After Next, D1 is one step past the last pass, so D1 - U1*2 is the last pass's diameter.
        ' In the example 21.5+0.5 = 22 is still above 20.5, so one more pass is cut at the start
        ' diameter 20.
        If D1 - U1 * 2 + U2 > G71Data_1(0).Dn + U2 And Inside = False Or D1 - U1 * 2 + U2 <= G71Data_1(0).Dn + U2 And Inside = True Then
            ' As D1 in the loop, D0_1 is the contour X; the pass itself runs at D0_1 + U2.
            D0_1 = G71Data_1(0).Dn  '进刀到首程序段起点X,即D0-U1*2 小于起点
            '对刀、粗车1--进刀
            moveType.mvType = "00" '「指令」模式
            moveType.Dnext = G71Data_1(0).Dn + U2  '下一粗车进刀点右进刀
            moveType.Lnext = L0
            moveType.main()
            If reset Then Exit Sub

            '对刀、粗车2--进刀  
            moveType.mvType = "01" '加工模式
            moveType.Lnext = calZ(D0_1) + W2  '下一粗车进刀点下刀
            moveType.main()
            If reset Then Exit Sub
            lastReachY = reachY
            runG71_3(D0_1)
            '对刀、粗车3--切削  
            moveType.mvType = "01" '加工模式
            moveType.Dnext = moveType.Dnow + R1 '进刀量左进加工，即退到左移坐标系,
            moveType.main()
            If reset Then Exit Sub
            '对刀、粗车4--退刀  
            moveType.mvType = "00" '定位模式
            moveType.Lnext = L0 '下一粗车退刀点退,即设置安全点
            moveType.main()
            If reset Then Exit Sub

            lastD = D0_1 + U2
            lastL = calZ(D0_1) + W2

        End If

    End Sub

    ''' <summary>
    ''' Finds the contour point that the pass diameter y has reached, then moves along the offset
    ''' contour from there up to the previous pass's index.
    ''' </summary>
    Private Overloads Sub runG71_3(ByVal y As Single)
        'y: 粗精车交点
        Dim beginI As Short
        Dim i As Short
        For i = 0 To UBound(G71Data_1)
            ' Outside, this stops at the first point larger than y; inside, at the first point not
            ' above y.
            If y >= G71Data_1(i).Dn And Inside = True Or y < G71Data_1(i).Dn And Inside = False Then
                reachY = i
                Exit For
            End If
            ' reachY still holds the previous pass's value here, so this fallback to the last
            ' index, with no contour moves, applies only while it is 0.
            If i = UBound(G71Data_1) And reachY = 0 Then
                reachY = UBound(G71Data_1)
                Exit Sub
            End If
        Next
        ' A lastReachY of 0 means there was no earlier pass; it widens to the last index, and if
        ' this pass lands there too, the target becomes the last contour point itself.
        If lastReachY = 0 Then
            lastReachY = UBound(G71Data_1)
            If reachY = UBound(G71Data_1) Then
                lastL = G71Data_1(reachY).Ln
                lastD = G71Data_1(reachY).Dn
            End If
        End If

        ' Same block as the previous pass: one move straight to the previous entry point, using
        ' this block's G code and radius.
        If reachY = lastReachY Then
            moveType.mvType = G71Data_1(reachY).Gcd
            moveType.Lnext = lastL
            moveType.Dnext = lastD
            moveType.Rc = G71Data_1(reachY).Rn
            moveType.main()
            Exit Sub

        Else
            For beginI = reachY To lastReachY
                ' While points stay on the cutting side of reachY's diameter, each gets an offset
                ' move; at the first point back past it, the tool feeds along Z to the contour at
                ' its current X and the trace ends.
                If G71Data_1(beginI).Dn >= G71Data_1(reachY).Dn And Inside = False Or G71Data_1(beginI).Dn <= G71Data_1(reachY).Dn And Inside = True Then
                    moveType.mvType = G71Data_1(beginI).Gcd
                    moveType.Lnext = G71Data_1(beginI).Ln + W2
                    moveType.Dnext = G71Data_1(beginI).Dn + U2
                    moveType.Rc = G71Data_1(beginI).Rn
                    moveType.main()
                    If reset Then Exit Sub
                Else
                    moveType.mvType = "01"
                    moveType.Dnext = moveType.Dnow
                    moveType.Lnext = calZ(moveType.Dnow)
                    moveType.main()
                    If reset Then Exit Sub
                    Exit For
                End If
            Next


        End If

    End Sub

    ''' <summary>
    ''' Like runG71_3, but the search covers only beginI to endI, outside uses &lt;=, and the end
    ''' target is lastD_L/lastL_L.
    ''' </summary>
    Private Overloads Sub runG71_3Left(ByVal y As Single, ByVal beginI As Short, ByVal endI As Short)

        Dim i As Short
        For i = beginI To endI
            If y >= G71Data_1(i).Dn And Inside = True Or y <= G71Data_1(i).Dn And Inside = False Then
                reachY = i
                Exit For
            End If
            ' Here the fallback to the last index applies whenever the range reaches it, whatever
            ' reachY held.
            If i = UBound(G71Data_1) Then
                reachY = UBound(G71Data_1)
                Exit Sub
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
            If reset Then Exit Sub

            ' The single-move case stores where it ended; doCutAu then overwrites both values with
            ' its own pass start.
            lastD_L = moveType.Dnow
            lastL_L = moveType.Lnow
            Exit Sub

        Else
            For beginI = reachY To lastReachY
                If G71Data_1(beginI).Dn >= G71Data_1(reachY).Dn And Inside = False Or G71Data_1(beginI).Dn <= G71Data_1(reachY).Dn And Inside = True Then
                    moveType.mvType = G71Data_1(beginI).Gcd
                    moveType.Lnext = G71Data_1(beginI).Ln + W2
                    moveType.Dnext = G71Data_1(beginI).Dn + U2
                    moveType.Rc = G71Data_1(beginI).Rn
                    ' The last point of the walk goes to the stored exit-wall target instead of
                    ' its offset contour point.
                    If beginI = lastReachY Then
                        moveType.mvType = G71Data_1(beginI).Gcd
                        moveType.Lnext = lastL_L
                        moveType.Dnext = lastD_L
                        moveType.Rc = G71Data_1(beginI).Rn
                    End If

                    moveType.main()
                    If reset Then Exit Sub
                Else
                    ' Unlike runG71_3, a point past reachY's diameter gives a Z feed at the
                    ' current X, and the walk continues.
                    moveType.mvType = "01"
                    moveType.Dnext = moveType.Dnow
                    moveType.Lnext = calZ(moveType.Dnow)
                    moveType.main()
                    If reset Then Exit Sub

                End If
            Next


        End If

    End Sub
    ''' <summary>
    ''' reachYR becomes the first index in the range whose diameter is not above y; if none
    ''' qualifies, it keeps its previous value.
    ''' </summary>
    Private Sub runG71_3Right(ByVal y As Single, ByVal beginI As Short, ByVal endI As Short)
        Dim i As Short

        For i = beginI To endI

            If y >= G71Data_1(i).Dn Then
                reachYR = i
                Exit For

            End If
        Next
        ' Same index as the last pocket pass: one move down to y+U2 at the Z from calZ_AuRight.
        If reachYR = lastreachYR Then
            moveType.mvType = G71Data_1(reachYR).Gcd
            moveType.Lnext = calZ_AuRight(y, beginI, endI)
            moveType.Dnext = y + U2
            moveType.Rc = G71Data_1(reachYR).Rn
            moveType.main()
            If reset Then Exit Sub
        Else
            ' Replays the entry-wall points from the previous index to the new one; intermediate
            ' points take their raw Z (no W2), and the final point is at depth y.
            For i = lastreachYR To reachYR
                If i = reachYR Then
                    moveType.mvType = G71Data_1(i).Gcd
                    moveType.Lnext = calZ_AuRight(y, beginI, endI)
                    moveType.Dnext = y + U2
                    moveType.Rc = G71Data_1(i).Rn
                Else
                    moveType.mvType = G71Data_1(i).Gcd
                    moveType.Lnext = G71Data_1(i).Ln
                    moveType.Dnext = G71Data_1(i).Dn + U2
                    moveType.Rc = G71Data_1(i).Rn
                End If

                moveType.main()
                If reset Then Exit Sub
            Next
            lastreachYR = reachYR
        End If


    End Sub

#Region "G71.1"
    ''' <summary>
    ''' Inserts the extreme diameter of each G02/G03 arc into the contour when it lies strictly
    ''' inside the arc's Z span, then records dMax.
    ''' </summary>
    Public Sub data_Au()
        '从原始数据得到下凹槽的凸点、转折点

        G71Data_Au = G71Data_1
        Dim pnum As Short '程序段数
        pnum = UBound(G71Data_Au) '不一定pnum=UBound(G71Data_1)

        '   step4     插凸点
        Dim ps(3) As Single   'ps(0)X, ps(1)Z, ps(2)R
        Dim num As Short = 0
        Dim i As Short
        Dim j As Short
        For i = 0 To UBound(G71Data_1)   '不一定pnum=UBound(G71Data_1)
            Dim X1, X2, L1, L2, R As Object 'start ,end coordinate and R
            If G71Data_1(i).Gcd = "03" Then
                X1 = G71Data_1(i - 1).Dn
                X2 = G71Data_1(i).Dn
                L1 = G71Data_1(i - 1).Ln
                L2 = G71Data_1(i).Ln
                R = G71Data_1(i).Rn
                ' ps(0) is compared with the end Z values, and (ps(1) ± R) * 2 gives the inserted
                ' diameter; e.g. ps(1) 15 and R 5 give 40 for a G03.
                ps = calC.calCircle(X1, X2, L1, L2, R, 3)
                If G71Data_1(i).Ln < ps(0) And G71Data_1(i - 1).Ln > ps(0) Then
                    ReDim Preserve G71Data_Au(pnum + 1)
                    num = num + 1
                    ' num counts source blocks plus insertions, so num-1 is the arc's end point in
                    ' G71Data_Au; shifting up frees that slot, and the extreme keeps the copied
                    ' end point's G code and radius.
                    For j = UBound(G71Data_Au) To num Step -1
                        G71Data_Au(j) = G71Data_Au(j - 1)
                    Next
                    G71Data_Au(num - 1).Dn = (ps(1) + R) * 2
                    G71Data_Au(num - 1).Ln = ps(0)
                    pnum = UBound(G71Data_Au)

                End If

            End If
            If G71Data_1(i).Gcd = "02" Then
                X1 = G71Data_1(i - 1).Dn
                X2 = G71Data_1(i).Dn
                L1 = G71Data_1(i - 1).Ln
                L2 = G71Data_1(i).Ln
                R = G71Data_1(i).Rn
                ps = calC.calCircle(X1, X2, L1, L2, R, 2)
                ' A G02 extreme must also sit 0.1*R short of the start Z before it is inserted.
                If G71Data_1(i).Ln < ps(0) And G71Data_1(i - 1).Ln > ps(0) + 0.1 * G71Data_1(i).Rn Then
                    ReDim Preserve G71Data_Au(pnum + 1)
                    num = num + 1
                    For j = UBound(G71Data_Au) To num Step -1
                        G71Data_Au(j) = G71Data_Au(j - 1)
                    Next
                    G71Data_Au(num - 1).Dn = (ps(1) - R) * 2
                    G71Data_Au(num - 1).Ln = ps(0)
                    pnum = UBound(G71Data_Au)

                End If

            End If

            ' Advances once for every source block, on top of any insertion above.
            num = num + 1

        Next

        'step5     计算X最大位置
        'start
        For i = 0 To UBound(G71Data_Au)

            If i = 0 Then
                dMax = G71Data_Au(i).Dn
            Else
                If G71Data_Au(i).Dn > dMax Then
                    dMax = G71Data_Au(i).Dn
                End If
            End If
        Next
        ReDim G71Data_1(UBound(G71Data_Au))
        G71Data_1 = G71Data_Au


    End Sub

    ''' <summary>
    ''' Marks peaks and valleys, then cuts one pocket for each marked peak. Example: diameters 20,
    ''' 40, 30, 36, 32, 44 mark indexes 1 and 3 with 2, and indexes 2 and 4 with 1.
    ''' </summary>
    Public Sub cutAu()
        '2014/06/30
        '2014/06/28

        '数据分段独立，每个区条运行，最低点

        '数组下标是与G71Data_1的下标，而且初始0值是为了数组其它值相同，便于下一语句查询
        ReDim markAu(UBound(G71Data_1))

        Dim beginAu As Short '下凹槽的起点
        Dim endAu As Short

        Dim minD As Single
        Dim minDNum As Short
        Dim dBegin As Single
        Dim dEnd As Single
        Dim i As Short
        Dim j As Short

        '对凹槽的起始、终止、特殊的转折点的标记,下凹槽。区间中，数组下标并不与G71Data_1一致
        For i = 1 To UBound(G71Data_1) - 1

            If G71Data_1(i).Dn > G71Data_1(i + 1).Dn And G71Data_1(i).Dn >= G71Data_1(i - 1).Dn Then

                markAu(i) = 2
                dBegin = G71Data_1(i).Dn
            End If

            If G71Data_1(i).Dn < G71Data_1(i + 1).Dn And G71Data_1(i).Dn < G71Data_1(i - 1).Dn Then

                markAu(i) = 1
            End If
            ' A flat-bottom point equal to its predecessor counts as a valley if it is below the
            ' latest peak.
            If G71Data_1(i).Dn < G71Data_1(i + 1).Dn And G71Data_1(i).Dn <= G71Data_1(i - 1).Dn Then
                If dBegin > G71Data_1(i).Dn Then
                    markAu(i) = 1
                End If
            End If

        Next
        For i = 0 To UBound(G71Data_1)
            If markAu(i) = 2 Then
                beginAu = i
                ' The pocket ends at the first later point back at or above the peak diameter; in
                ' the example, 40 ends at index 5 (44). The fallback relies on endAu being reset
                ' to 0 after each pocket.
                For j = i + 1 To UBound(G71Data_1)
                    If G71Data_1(j).Dn >= G71Data_1(i).Dn Then
                        endAu = j
                        Exit For
                    End If
                Next
                If endAu = 0 Then endAu = UBound(G71Data_1)

                minD = 0
                ' minD becomes the largest valley diameter inside the pocket, so passes go down
                ' only to the shallowest valley; in the example, valleys 30 and 32 give 32 at
                ' index 4.
                For j = beginAu + 1 To endAu - 1
                    If markAu(j) = 1 Then
                        dEnd = G71Data_1(j).Dn
                    End If
                    If markAu(j) = 1 And dEnd > minD Then
                        minD = dEnd
                        minDNum = j
                    End If
                Next

                ' With no valley, the last positive diameter between the peak and the end becomes
                ' the depth.
                If minD = 0 And minDNum = 0 Then
                    For j = beginAu + 1 To endAu
                        dEnd = G71Data_1(j).Dn
                        If dEnd > 0 Then
                            minD = dEnd
                            minDNum = j
                        End If
                    Next
                End If

                '开始对区段内的数组下标对应有值数据,开始试探
                doCutAu(beginAu, endAu, minD, minDNum)
                beginAu = 0
                endAu = 0
                minD = 0
                minDNum = 0
            End If
            If reset Then
                Line_Gsk980.G7X = 0
                Exit For
            End If
        Next

    End Sub
    ''' <summary>
    ''' Cuts one pocket in passes, each going down the entry wall, across at depth y, and along the
    ''' exit wall.
    ''' </summary>
    Private Sub doCutAu(ByVal beginAu As Short, ByVal endAu As Short, ByVal minD As Single, ByVal minDNum As Short)
        '2014/07/02
        Dim d As Single
        Dim l As Single

        moveType.Dnext = G71Data_1(beginAu).Dn + U2  '下一粗车进刀点右进刀
        moveType.mvType = "00"
        moveType.main()

        moveType.Lnext = G71Data_1(beginAu).Ln
        moveType.mvType = "00"
        moveType.main()

        ' Entry-wall tracing starts just after the peak; the first exit-wall target is the pocket
        ' end point.
        lastreachYR = beginAu + 1
        lastReachY = endAu
        lastD_L = G71Data_1(endAu).Dn + U2
        lastL_L = G71Data_1(endAu).Ln

        Dim y As Single
        ' U1 already carries runG71's sign; e.g. from 40.5 with U1 -2, y is 36.5 and then 32.5,
        ' and with minD 32 the loop stops there.
        For y = moveType.Dnow + U1 * 2 To minD Step U1 * 2
            runG71_3Right(y, beginAu, minDNum)
            If reset Then Exit Sub

            lastD = moveType.Dnow
            lastL = moveType.Lnow
            d = moveType.Dnow
            l = moveType.Lnow
            moveType.mvType = "00"
            moveType.Lnext = calZ_Au(y, minDNum, endAu)

            ' The "00" above is replaced before the move, so the crossing to the exit wall at
            ' depth y is a feed.
            moveType.mvType = "01"
            moveType.main()
            '中线左侧运行
            If reset Then Exit Sub

            Dim d_L As Single, l_L As Single   '下凹槽左下刀点的起点
            d_L = moveType.Dnow
            l_L = moveType.Lnow

            runG71_3Left(y, minDNum, endAu)

            If reset Then Exit Sub

            ' This pass's exit-wall start becomes the next pass's runG71_3Left target.
            lastD_L = d_L
            lastL_L = l_L

            ' Rapid back to this pass's entry-wall point before stepping deeper.
            moveType.Lnext = l
            moveType.Dnext = d
            moveType.mvType = "00"
            moveType.main()
            If reset Then Exit Sub


        Next

    End Sub
#End Region

    ''' <summary>
    ''' Returns the Z where the contour meets X = y. If no segment qualifies, it returns 0. A
    ''' diameter beyond the contour gives its last Z; callers add W2.
    ''' </summary>
    Public Overrides Function calZ(ByVal y As Single) As Single
        Dim j As Short
        Dim z As Single
        ' In pocket mode, only diameters above dMax short-circuit, since the contour rises and
        ' falls.
        If G71Au Then '凹槽
            If y > dMax Then
                z = G71Data_1(UBound(G71Data_1)).Ln

                Return z
            End If
        Else
            If y < G71Data_1(UBound(G71Data_1)).Dn And Inside = True Or y > G71Data_1(UBound(G71Data_1)).Dn And Inside = False Then '粗精车交点y不在G71Data_1(UBound(G71Data_1)).Dn内
                z = G71Data_1(UBound(G71Data_1)).Ln
                Return z
            End If
        End If

        For j = 1 To UBound(G71Data_1)
            ' Starting at index 1, the first point that y has reached is passed to do_CalZ; a step
            ' with equal X at both ends gives no single Z for a diameter and is skipped.
            If y >= G71Data_1(j).Dn And Inside = True Or y < G71Data_1(j).Dn And Inside = False Then
                If G71Data_1(j).Dn = G71Data_1(j - 1).Dn Then '    450, Y = LA + ((Z - XA) * (LB - LA) / (XB - XA))
                Else
                    z = do_CalZ(y, j)
                    Return z

                End If

            End If

        Next
        Return z

    End Function

#Region "G71.1"

    ''' <summary>
    ''' Returns the exit-wall Z at diameter y between a valley (beginI) and the pocket end (endI); a
    ''' y above dMax gives the last Z plus W2.
    ''' </summary>
    Public Function calZ_Au(ByVal y As Single, ByVal beginI As Short, ByVal endI As Short) As Single
        Dim j As Short '转折点下标 
        Dim z As Single
        Dim nowd As Short
        Dim d As Short

        If y > dMax Then
            z = G71Data_1(UBound(G71Data_1)).Ln + W2
            Return z

        End If

        'step2        '对下刀最右侧端点

        Dim fl As Short
        ' The scan runs from the lower end toward the higher one, so the first point at or above y
        ' lies on the rising wall.
        If G71Data_1(endI).Dn > G71Data_1(beginI).Dn Then '凹槽的直径大的靠右
            fl = beginI
            nowd = endI
            d = 1

        Else
            fl = endI
            nowd = beginI
            d = -1

        End If


        ' A y above the end point's diameter gets the end point's Z, without W2.
        If y > G71Data_1(endI).Dn Then
            z = G71Data_1(endI).Ln
            Return z
        End If
        '对下刀最右侧端点
        For j = fl To nowd Step d
            If y <= G71Data_1(j).Dn Then
                If G71Data_1(j).Dn = G71Data_1(j - 1).Dn Then '    450, Y = LA + ((Z - XA) * (LB - LA) / (XB - XA))
                Else
                    z = do_CalZ(y, j)
                    Return z

                End If

            End If

        Next
        Return z

    End Function
    ''' <summary>
    ''' Scans from the valley back toward the peak and interpolates with the following point; it
    ''' returns 0 if no point reaches y.
    ''' </summary>
    Public Function calZ_AuRight(ByVal y As Single, ByVal beginI As Short, ByVal endI As Short) As Single

        '对下刀最右侧端点

        Dim j As Short

        For j = endI To beginI Step -1
            If y <= G71Data_1(j).Dn Then

                ' Equal diameters on j and j+1 give no single Z, so that pair is skipped.
                If G71Data_1(j + 1).Dn = G71Data_1(j).Dn Then
                Else
                    '    450, Y = LA + ((Z - XA) * (LB - LA) / (XB - XA))
                    calZ_AuRight = do_CalZ(y, j + 1)
                    Exit Function
                End If
            End If
        Next

    End Function
#End Region
End Class
