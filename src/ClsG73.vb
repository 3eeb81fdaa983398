''' <summary>
''' Generates a pattern-repeating rough cycle. After a rapid to a start point offset by 2*U1 in
''' diameter and W1 in length, it traces the whole profile R1 times, each pass shifted closer to the
''' finished shape. Between passes it returns to a shrinking retract point, and at the end to D0,
''' L0.
''' </summary>
Public Class ClsG73
    Inherits ClsG71

    Public Overrides Sub runG71()
        Dim D1, W3 As Single
        Dim X1, R, Z1 As Single
        Dim index As Short, Stemp As Object

        D1 = G71Data_1(0).Ln + W2

        moveType.Dnow = D0
        moveType.Lnow = L0

        If U1 > 0 Then
            Inside = False
        Else
            Inside = True
        End If

        moveType.mvType = 0
        moveType.Dnext = D0 + 2 * U1
        moveType.Lnext = L0 + W1
        moveType.main()
        ' Per-pass steps: U1=3, W1=0, R1=3 and U2=0.4 give diameter offsets of 4.4, 2.4 and 0.4,
        ' so the last pass leaves only U2.
        X1 = U1 / R1
        W3 = W1 / R1
        For index = 1 To R1
            R = (U1 - (X1 * index)) * 2 + U2
            Z1 = W1 - (W3 * index) + W2
            For n As Short = 0 To UBound(G71Data_1)
                moveType.mvType = G71Data_1(n).Gcd
                moveType.Dnext = G71Data_1(n).Dn + R
                moveType.Lnext = G71Data_1(n).Ln + Z1
                moveType.Rc = G71Data_1(n).Rn
                moveType.main()
                If reset = True Then
                    Exit Sub
                End If
                doEsp()
            Next
            moveType.mvType = 0
            moveType.Dnext = D0 + (U1 - (index * X1)) * 2
            moveType.Lnext = L0 + W1 - (index * W3)
            moveType.main()
        Next index

        moveType.mvType = 0
        moveType.Dnext = D0
        moveType.Lnext = L0
        moveType.main()

        Dim prg As frmPrg = If(Line_GSK980New.M98, frmMain.frmPrg_sub, frmMain.frmPrg1)
        Stemp = prg.runNumber
        ' Resume after the cycle's end block, in the subprogram when the cycle is in one.
        prg.runNumber = endN
        outG71 = True

    End Sub

End Class
