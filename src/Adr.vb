''' <summary>
''' Turns a planar step into polar form and back. The first constructor takes the step's components
''' (dL, dhD) and gives the angle Ang in radians, measured from the +dL direction, and the length
''' Lth. The second constructor goes the other way from an angle alone. Pause is a shared wait loop
''' driven by the m_Pause flag.
''' </summary>
Public Class Adr

    Public dhD As Single, dL As Single, Ang As Single
    Public Lth As Single, Direction As Short

    Public Sub New(ByVal d_L As Single, ByVal d_hD As Single)

        dhD = d_hD : dL = d_L
        ' A step within a ratio of 0.0005 of an axis snaps to that axis, so Ang is exactly 0, π/2,
        ' π or 3π/2 and Lth keeps the sign of the larger component, e.g. (-3, 0.001) gives Ang = π
        ' and Lth = -3.
        If Math.Abs(dhD) / Math.Abs(dL) < 0.0005 Then
            If dL > 0 Then Ang = 0 Else Ang = Math.PI
            Lth = dL : Exit Sub
        ElseIf Math.Abs(dL) / Math.Abs(dhD) < 0.0005 Then
            If dhD > 0 Then Ang = Math.PI / 2 Else Ang = Math.PI + Math.PI / 2
            Lth = dhD : Exit Sub
        End If


        ' Atan only covers -π/2..π/2, so the quadrant offset puts Ang in 0..2π: (-1, 1) gives -π/4
        ' + π = 3π/4 and (1, -1) gives -π/4 + 2π = 7π/4.
        Select Case direct(d_L, d_hD)
            Case 1
                Ang = Math.Atan(d_hD / d_L)
            Case 2
                Ang = Math.Atan(d_hD / d_L) + Math.PI
            Case 3
                Ang = Math.Atan(d_hD / d_L) + Math.PI
            Case 4
                Ang = Math.Atan(d_hD / d_L) + 2 * Math.PI
        End Select
        Lth = Math.Sqrt(dL * dL + dhD * dhD) : Exit Sub
    End Sub

    ''' <summary>
    ''' The step length is always moveType.Rc, and the components are taken from it along _ang.
    ''' </summary>
    Public Sub New(ByVal _ang As Single)
        Ang = _ang : Lth = moveType.Rc
        dhD = Lth * Math.Sin(_ang)
        dL = Lth * Math.Cos(_ang)
    End Sub

    Private Shared Function direct(ByVal dL As Single, ByVal dHD As Single)
        If dL >= 0 And dHD >= 0 Then
            direct = 1
        ElseIf dL < 0 And dHD >= 0 Then
            direct = 2
        ElseIf dL <= 0 And dHD < 0 Then
            direct = 3
        ElseIf dL > 0 And dHD < 0 Then
            direct = 4
        Else
            direct = 5
            Exit Function
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' Returns only once m_Pause is false, handling pending window events on every turn so other
    ''' event code keeps running during the wait.
    ''' </summary>
    Public Shared Sub Pause()
        My.Application.DoEvents()
        Do While m_Pause
            My.Application.DoEvents()
        Loop
    End Sub

End Class
