''' <summary>
''' Generates the moves of a facing rough cycle. Repeated passes step along the length by W1, each
''' plunging to the profile diameter found by calD plus the allowance U2. One pass then traces the
''' G71Data_1 profile offset by U2 and W2, followed by a rapid back to the start point. Every move
''' sets moveType's mvType and next coordinates before calling main, and the cycle stops early when
''' reset is set.
''' </summary>
Public Class ClsG72
    Inherits ClsG71

    Public Overrides Sub runG71()
        Dim D1 As Single
        Dim i As Short
        Dim X1, Z1 As Single
        Dim Stemp As Object

        D1 = G71Data_1(0).Ln + W2

        moveType.Dnow = D0
        moveType.Lnow = L0

        If G71Data_1(0).Dn > G71Data_1(UBound(G71Data_1)).Dn Then
            Inside = False
        Else
            Inside = True
        End If

        ' Passes start one W1 step inside L0 and continue while X1 stays at or above D1; L0=10,
        ' W1=2 and W2=0.5 give X1=7.5, 5.5, and so on, so the first cut is at length 8.
        For X1 = L0 - W1 - W2 To D1 Step -W1
            moveType.mvType = "00"
            moveType.Dnext = D0
            moveType.Lnext = X1 + W2
            moveType.main()
            moveType.mvType = "01"
            ' Feeds in diameter to the profile at this length, leaving U2 for finishing.
            moveType.Dnext = calD(X1) + U2
            moveType.main()
            moveType.mvType = "01"
            moveType.Lnext = X1 + W2 + R1
            moveType.main()
            moveType.mvType = "00"
            moveType.Dnext = D0
            moveType.main()
            If reset = True Then
                Exit Sub
            End If

        Next X1

        ' In the finishing pass, each profile point keeps its own move code and arc radius, offset
        ' by U2 in diameter and W2 in length.
        For i = 0 To UBound(G71Data_1)
            moveType.mvType = G71Data_1(i).Gcd
            moveType.Dnext = G71Data_1(i).Dn + U2
            moveType.Lnext = G71Data_1(i).Ln + W2
            moveType.Rc = G71Data_1(i).Rn
            moveType.main()
            If reset = True Then
                Exit Sub
            End If

        Next i

        moveType.mvType = 0
        moveType.Dnext = D0
        moveType.Lnext = L0
        moveType.main()

        Dim prg As frmPrg = If(Line_GSK980New.M98, frmMain.frmPrg_sub, frmMain.frmPrg1)
        Stemp = prg.runNumber
        ' Resuming at endN continues the program (or the subprogram) after the cycle's end block.
        prg.runNumber = endN
        outG72 = True

    End Sub

    ''' <summary>
    ''' Scans the points in order for the first whose Ln reaches L, then interpolates on the segment
    ''' ending there; past the last point it holds that point's Dn.
    ''' </summary>
    Public Function calD(ByVal L As Single) As Single
        Dim index As Short, tmp, D, R, calCircleValue(3) As Single

        If L > G71Data_1(UBound(G71Data_1)).Ln Then
            calD = G71Data_1(UBound(G71Data_1)).Dn
            Exit Function
        End If

        For index = 0 To UBound(G71Data_1)
            If L <= G71Data_1(index).Ln Then
                Select Case G71Data_1(index).Gcd
                    Case "00", "01"
                        If index > 0 Then
                            ' A segment with no change in length is skipped, so the scan moves on
                            ' to the next point.
                            If G71Data_1(index).Ln = G71Data_1(index - 1).Ln Then
                                Exit Select
                            ElseIf G71Data_1(index).Dn = G71Data_1(index - 1).Dn Then
                                calD = G71Data_1(index).Dn
                                Exit Function
                            Else
                                ' tmp is the radius change per unit length; a previous point (Dn
                                ' 20, Ln 0), a current point (Dn 40, Ln 10) and L=5 give tmp=1 and
                                ' 40-5*1*2=30.
                                tmp = (G71Data_1(index).Dn - G71Data_1(index - 1).Dn) / 2 / (G71Data_1(index).Ln - G71Data_1(index - 1).Ln)
                                calD = G71Data_1(index).Dn - (G71Data_1(index).Ln - L) * tmp * 2
                                Exit Function
                            End If
                        End If
                    Case "03", "02"
                        ReDim calCircleValue(3)
                        R = G71Data_1(index).Rn

                        If G71Data_1(index).Gcd = "03" Then
                            calCircleValue = calC.calCircle(G71Data_1(index - 1).Dn, G71Data_1(index).Dn, G71Data_1(index - 1).Ln, G71Data_1(index).Ln, R, 3)
                        End If

                        If G71Data_1(index).Gcd = "02" Then
                            calCircleValue = calC.calCircle(G71Data_1(index - 1).Dn, G71Data_1(index).Dn, G71Data_1(index - 1).Ln, G71Data_1(index).Ln, R, 2)
                        End If

                        ' Elements 0 and 1 serve as the arc centre in length and radius, so tmp is
                        ' the radial distance from that centre at L.
                        tmp = Math.Sqrt(Math.Abs((R * R) - ((L - calCircleValue(0)) ^ 2)))

                        moveType.startA = calCircleValue(2)
                        moveType.endA = calCircleValue(3)

                        ' The start and end angles choose the side of the centre; if no branch
                        ' matches, the scan continues, and the function returns 0 when nothing
                        ' matches.
                        If G71Data_1(index).Gcd = "03" And moveType.startA >= pi / 2 Then
                            calD = (calCircleValue(1) - tmp) * 2
                            Exit Function
                        ElseIf G71Data_1(index).Gcd = "02" And moveType.startA <= pi / 2 Then
                            calD = (calCircleValue(1) + tmp) * 2
                            Exit Function
                        ElseIf G71Data_1(index).Gcd = "02" And moveType.endA >= pi / 2 Then
                            calD = (calCircleValue(1) + tmp) * 2
                            Exit Function
                        End If
                End Select
            End If
        Next index

    End Function

End Class
