' Animates the tool from (Dnow, Lnow) to (Dnext, Lnext) on frmMain, treating D as twice the radial
' distance. main picks a step factor from Fm0 and dispatches on mvType to a straight move, an arc
' built by calCo and drawR, or a thread move, and then records the target as the new position.
' Each step moves the tool through clstool1 and writes the position to txtDnow and txtLnow. The
' line and arc loops call Adr.Pause and stop on Esp, leaving Dnow and Lnow at the point reached.
Imports System.Math

Public Class moveType

    Public Shared mvType As Short
    Public Shared mT As String = "01"
    Public Shared Dnext, Lnext, Dnow, Lnow, sp As Single
    ''' <summary>
    ''' Rc divides the angular step in drawR, Fm is the per-step distance in moveScrew, and Fm0
    ''' selects sp.
    ''' </summary>
    Public Shared Rc, Fm, Fm0 As Single
    ''' <summary>
    ''' Every step is fV times sp, so a larger frmMain.per gives finer steps; main re-reads per on
    ''' each call.
    ''' </summary>
    Private Shared fV As Single = 1 / frmMain.per
    Public Const pi As Single = 3.1415927
    Private Shared poX, poY As Single
    Public Shared startA, endA As Single
    ''' <summary>
    ''' poL and poHD are added to the Adr offsets in drawR, with poHD on the half-D scale because
    ''' the sum is doubled. mS divides the thread delay.
    ''' </summary>
    Public Shared poL, poHD, mS As Single

    Public Shared Sub main()

        If Dnow = Dnext And Lnow = Lnext Then Exit Sub

        fV = 1 / frmMain.per

        ' The bounds are inclusive, e.g. Fm0 = 100 falls under 110 and gives sp 0.75, and Fm0 = 50
        ' gives 0.25.
        Select Case Fm0
            Case Is <= 50
                sp = 0.25
            Case Is <= 80
                sp = 0.5
            Case Is <= 110
                sp = 0.75
            Case Is <= 150
                sp = 1
            Case Is <= 200
                sp = 1.25
            Case Is <= 300
                sp = 1.5
            Case Is <= 400
                sp = 2
            Case Is > 400
                sp = 2.25
        End Select

        ' Rapid moves (type 0) ignore the feed table. An mvType outside 0 to 4 moves nothing, and
        ' the code below jumps straight to the target.
        Select Case mvType
            Case Is = 0
                sp = 2.5
                Call Move0()
            Case Is = 1
                Call Move1()
            Case Is = 2
                Call Move2()
            Case Is = 3
                Call Move3()
            Case Is = 4
                Call Move4()
        End Select

        ' On dataErr, Dnow and Lnow stay unchanged. On Esp, they keep the point where the loop
        ' stopped.
        If dataErr Then Exit Sub
        If Esp Then Exit Sub

        frmMain.txtDnow.Text = Dnext
        frmMain.txtLnow.Text = Lnext

        If highSpeed Then frmMain.clstool1.showTool(mT, Dnext, Lnext)

        ' A loop with a Single step can end up to one step short of the target, so the exact
        ' target is written here.
        Dnow = Dnext
        Lnow = Lnext

    End Sub

    Public Shared Sub Move0()

        Call MoveLine(sp)

    End Sub

    Public Shared Sub Move1()

        Call MoveLine(sp)

    End Sub

    Public Shared Sub Move2()

        Call calCo(2)
        If dataErr Then Exit Sub

        Call drawR(sp)

    End Sub

    Public Shared Sub Move3()

        Call calCo(3)
        If dataErr Then Exit Sub

        Call drawR(sp)

    End Sub

    Public Shared Sub Move4()

        Call moveScrew()
        If reset Then Exit Sub

    End Sub

    ''' <summary>
    ''' Handles three cases: a pure L move, a pure D move, and a slanted move. The slanted move is
    ''' stepped along whichever axis changes more in radial terms, and the other axis is
    ''' interpolated.
    ''' </summary>
    Public Shared Sub MoveLine(ByVal sp1)

        Dim k, s, ss, sz As Single
        Dim d0, d1, o, eefrm As Single
        Dim k0, k1

        ' A D change under 0.05 counts as a pure L move, when L changes at all.
        If Abs(Dnext - Dnow) < 0.05 And Lnext <> Lnow Then

            s = Sign(Lnext - Lnow) * fV * sp1

            For k = Lnow To Lnext Step s
                frmMain.clstool1.moveTool(mT, Dnext, k)
                frmMain.txtDnow.Text = Dnext
                frmMain.txtLnow.Text = k

                Call Adr.Pause()
                If Esp Then
                    Lnow = k
                    Exit For
                End If
            Next

        ElseIf Abs(Lnext - Lnow) < 0.05 Then

            s = Sign(Dnext - Dnow) * fV * sp1

            ' D is stepped twice as far as L so that each step covers the same radial distance.
            ' E.g. fV 0.1 and sp1 1 give L steps of 0.1 and D steps of 0.2.
            For k = Dnow To Dnext Step s * 2
                frmMain.clstool1.moveTool(mT, k, Lnext)
                frmMain.txtDnow.Text = k
                frmMain.txtLnow.Text = Lnext

                Call Adr.Pause()
                If Esp Then
                    Dnow = k
                    Exit For
                End If
            Next

        Else

            d0 = (Dnext - Dnow) / 2
            d1 = Lnext - Lnow

            eefrm = d0 / d1

            sz = fV * sp1

            ' When |eefrm| <= 1, L changes more, so L is stepped and D follows; otherwise D is
            ' stepped. E.g. D 10 to 20 with L 0 to -2 gives eefrm -2.5, so at D 12 the L value is
            ' 2 / 2 / -2.5 = -0.4.
            If Abs(eefrm) <= 1 Then
                If d1 <= 0 Then sz = -sz
                For k = Lnow To Lnext Step sz
                    o = Dnow + (k - Lnow) * eefrm * 2
                    frmMain.clstool1.moveTool(mT, o, k)

                    frmMain.txtDnow.Text = o
                    frmMain.txtLnow.Text = k

                    Call Adr.Pause()
                    If Esp Then
                        Lnow = k
                        Dnow = o
                        Exit For
                    End If
                Next
            Else
                If d0 <= 0 Then sz = -sz
                For k = Dnow To Dnext Step sz

                    o = Lnow + (k - Dnow) / 2 / eefrm
                    frmMain.clstool1.moveTool(mT, k, o)

                    frmMain.txtDnow.Text = k
                    frmMain.txtLnow.Text = o

                    Call Adr.Pause()
                    If Esp Then
                        Dnow = k
                        Lnow = o
                        Exit For
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' The angular step is fV*sp1/Rc, so each step covers an arc length of about fV*sp1 whatever
    ''' the radius.
    ''' </summary>
    Public Shared Sub drawR(ByVal sp1)

        Dim st, h As Single
        Dim xx, yy

        st = 1 / Rc * fV * sp1

        ' Type 3 must sweep with a rising angle and type 2 with a falling one, so endA is shifted
        ' by 2*pi when needed. E.g. type 2 from 0.5 to 1.0 becomes 0.5 down to 1.0 - 2*pi, about
        ' -5.28.
        If mvType = 3 And endA < startA Then
            endA = endA + 2 * pi
        ElseIf mvType = 2 And endA > startA Then
            endA = -1 * (2 * pi - endA)
        End If

        If startA > endA Then st = -st

        For h = startA To endA Step st

            Dim cc As New Adr(h)
            yy = cc.dL + poL
            ' The Adr offsets are on the half-D scale, so the D coordinate is their sum doubled.
            xx = (cc.dhD + poHD) * 2
            cc = Nothing

            frmMain.clstool1.moveTool(mT, xx, yy)
            frmMain.txtDnow.Text = xx
            frmMain.txtLnow.Text = yy

            Call Adr.Pause()
            If Esp Then
                Lnow = yy
                Dnow = xx
                Exit For
            End If

        Next

    End Sub

    ''' <summary>
    ''' Covers the same three cases as MoveLine but steps by Fm. Each step draws the tool with
    ''' showTool, waits, then removes it with hideTool at the same point. The wait is a DoEvents
    ''' loop of 400000*scrawSpeed/mS passes, e.g. 1000 for scrawSpeed 4 and mS 1600. PictureBox1 is
    ''' refreshed first unless highSpeed is set.
    ''' </summary>
    Public Shared Sub moveScrew()

        Dim k, k1, s As Single
        Dim d0, d1, o, eefrm, fm1 As Single
        Dim k2, f, k3 As Double
        Dim k0, k00

        If Abs(Dnext - Dnow) < 0.05 Then

            s = Abs(Lnext - Lnow) / (Lnext - Lnow) * Fm

            For k = Lnow To Lnext Step s
                frmMain.clstool1.showTool(mT, Dnext, k)

                f = 400000.0 * scrawSpeed / mS

                If Not highSpeed Then frmMain.PictureBox1.Refresh()
                For k2 = 0 To f
                    My.Application.DoEvents()
                Next

                frmMain.txtDnow.Text = Dnext
                frmMain.txtLnow.Text = k
                frmMain.clstool1.hideTool(mT, Dnext, k)
            Next

        ElseIf Abs(Lnext - Lnow) < 0.05 Then

            s = Abs(Dnext - Dnow) / (Dnext - Dnow) * Fm

            For k = Dnow To Dnext Step s * 2
                frmMain.clstool1.showTool(mT, k, Lnext)

                f = 400000.0 * scrawSpeed / mS
                If Not highSpeed Then frmMain.PictureBox1.Refresh()
                For k2 = 0 To f
                    My.Application.DoEvents()
                Next

                frmMain.txtDnow.Text = k
                frmMain.txtLnow.Text = Lnext
                frmMain.clstool1.hideTool(mT, k, Lnext)
            Next

        Else
            d0 = (Dnext - Dnow) / 2
            d1 = Lnext - Lnow

            eefrm = d0 / d1

            fm1 = Fm

            If Abs(eefrm) <= 1 Then
                If d1 <= 0 Then fm1 = -fm1
                For k = Lnow To Lnext Step fm1

                    o = Dnow + (k - Lnow) * eefrm * 2
                    frmMain.clstool1.showTool(mT, o, k)

                    f = 400000.0 * scrawSpeed / mS
                    If Not highSpeed Then frmMain.PictureBox1.Refresh()
                    For k3 = 0 To f
                        My.Application.DoEvents()
                    Next

                    frmMain.txtDnow.Text = o
                    frmMain.txtLnow.Text = k
                    frmMain.clstool1.hideTool(mT, o, k)
                Next
            Else
                If d0 <= 0 Then fm1 = -fm1
                For k = Dnow To Dnext Step fm1

                    o = Lnow + (k - Dnow) / 2 / eefrm
                    frmMain.clstool1.showTool(mT, k, o)

                    f = 400000.0 * scrawSpeed / mS
                    If Not highSpeed Then frmMain.PictureBox1.Refresh()
                    For k3 = 0 To f
                        My.Application.DoEvents()
                    Next

                    frmMain.txtDnow.Text = k
                    frmMain.txtLnow.Text = o
                    frmMain.clstool1.hideTool(mT, k, o)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' dr is 2 or 3, passed from Move2 or Move3 to calC.calCircle with the move data. If calCircle
    ''' sets dataErr, the arc fields are left unchanged.
    ''' </summary>
    Public Shared Sub calCo(ByVal dr As Short)

        Dim f() As Single

        f = calC.calCircle(Dnow, Dnext, Lnow, Lnext, Rc, dr)
        If dataErr Then Exit Sub

        poL = f(0)
        poHD = f(1)
        startA = f(2)
        endA = f(3)

    End Sub

End Class

''' <summary>
''' The move types that moveType.main dispatches on: 0 rapid, 1 line, 4 thread.
''' </summary>
Public Enum movType
    G00 = 0
    G01 = 1
    t螺纹切削 = 4
End Enum
