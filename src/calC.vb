''' <summary>
''' Finds the centre of an arc of radius R that joins two points, and the angle from that centre to
''' each end. Points are given as a diameter D and an axial position L, and D is halved throughout,
''' so the results are in radius units. The result is {centre L, centre radius, start angle, end
''' angle}, with the angles taken from Adr. When the chord is longer than 2R, the function returns
''' Nothing after setting dataErr.
''' </summary>
Public Class calC
    Public Shared Function calCircle(ByVal D0 As Single, ByVal D1 As Single, ByVal L0 As Single, ByVal L1 As Single, _
                                     ByVal R As Single, ByVal Dr As Short) As Single()
        Dim M1 As Single, M2 As Single, BL As Single, Rrl As Single, Drl As Single
        Dim dX As Single, dY As Single, dIL As Single
        Dim mX As Single, mY As Single
        Dim Angm As Single, Angc As Single
        Dim ADR1 As Adr, ADR2 As Adr, ADR3 As Adr
        Dim keepA(3) As Single
        dX = L1 + L0 : dY = D1 + D0

        ' This is the chord midpoint; mY divides by 4 because (D1 + D0) / 2 averages diameters and
        ' a second halving gives a radius.
        mX = dX / 2 : mY = dY / 4
        dIL = (D1 - D0) / 2

        dX = L1 - L0
        ADR1 = New Adr(dX, dIL)

        Angm = ADR1.Ang
        If Math.Abs(ADR1.Lth) > 2 * R Then
            MsgBox("园弧数据错误，请检查！")
            dataErr = True
            Exit Function
        End If
        BL = 0.5 * ADR1.Lth
        ADR1 = Nothing
        ' The centre lies on the perpendicular bisector, turned +90° for Dr = 3 and -90° for Dr =
        ' 2; any other Dr leaves Angc at 0.
        If Dr = 3 Then Angc = Angm + Math.PI / 2
        If Dr = 2 Then Angc = Angm - Math.PI / 2
        If Angc > 2 * Math.PI Then Angc = Angc - 2 * Math.PI

        ' Gives the distance from the midpoint to the centre. Example: (L, D) from (0, 0) to (10,
        ' 20) with R = 10 gives chord (10, 10), BL ≈ 7.07 and Rrl ≈ 7.07; Dr = 3 gives Angc =
        ' 135°, centre (0, 10), start angle 3π/2 and end angle 0.
        Rrl = Math.Sqrt(R * R - BL * BL)

        dX = Rrl * Math.Cos(Angc) : dY = Rrl * Math.Sin(Angc)
        keepA(0) = mX + dX : keepA(1) = mY + dY
        M1 = L0 - keepA(0)
        Drl = D0 / 2 - keepA(1)
        M2 = L1 - keepA(0)
        BL = D1 / 2 - keepA(1)
        ADR2 = New Adr(M1, Drl)
        keepA(2) = ADR2.Ang

        ADR3 = New Adr(M2, BL)
        keepA(3) = ADR3.Ang
        ADR2 = Nothing : ADR3 = Nothing


        Return keepA
    End Function

End Class
