''' <summary>
''' Holds lathe tool outlines as seven-point polygons and draws, erases or hides the current tool on
''' frmMain's graphics surfaces. The constructor fills the built-in slots through setTool. showTool
''' looks up the outline for a tool number and stores it in pts, which clearTool and hideTool reuse,
''' so showTool must run first. Machine coordinates (diameter and length) become pixels through
''' offHD, offL and per. hindTool chooses whether the outline or its mirror across the spindle axis
''' is filled, highSpeed chooses gr or gr1, and moveTool runs show, wait and clear in sequence.
''' </summary>
Public Class ClsTool
    Friend Structure toolData
        Dim Numb As Short
        <VBFixedString(32), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=32)> Public Name As String
        Dim ArData() As Point
    End Structure
    ''' <summary>
    ''' Outline selected by the last showTool; it refers to the same array as the toolData1 slot,
    ''' not a copy.
    ''' </summary>
    Dim pts(6) As Point
    Dim movePts(6) As Point
    ''' <summary>
    ''' Mirror of movePts across the spindle axis line at Y = offHD * per.
    ''' </summary>
    Dim movePtsMR(6) As Point
    Dim dx, dy As Single
    ''' <summary>
    ''' Tool dimensions in pixels, read only when an instance is built, so changing them later
    ''' leaves existing outlines unchanged.
    ''' </summary>
    Public Shared tB1 As Single = 3
    Public Shared tB2 As Single = 3
    Public Shared tL1 As Single = 30
    Public Shared tL2 As Single = 10
    Public Shared tB3 As Single = 1
    Public Shared drD As Single = 20
    Dim bkcolor As Color = Color.FromArgb(255, 192, 255, 255)
    Friend Shared selTools() As String = {"90度外园刀", "60度螺纹刀", "外园切槽刀", "90度内孔刀", _
                                    "60度内螺纹刀", "90度反向外园刀", "内孔切槽刀", "端面切槽刀"}
    ''' <summary>
    ''' Slots 0 to 7 hold the built-in types, slot 12 holds the user-defined tool loaded by
    ''' getToolData, and slots 8 to 11 stay empty.
    ''' </summary>
    Friend toolData1(12) As toolData

    ''' <summary>
    ''' Slots 0 to 7 get the outlines of the eight types in selTools: seven vertices each, in pixels
    ''' from the tip at (0, 0), the body away from the spindle axis (positive Y) on the front post.
    ''' </summary>
    Public Sub New()
        ' h and t: half-widths of the 60 degree points, at depths tL2 and 2 * tB1.
        Dim h As Single = tL2 * Math.Tan(pi / 6), t As Single = 2 * tB1 * Math.Tan(pi / 6)
        Dim bar As Single = 2 * tL1, r As Single = drD / 2
        ' Each call passes seven X, Y pairs, ending at the tip again to close the shape.
        setTool(0, 0, 0, tL2, tB1, tL2, tL1, tB3, tL1, tB3, tL2, 0, tB2, 0, 0)
        setTool(1, 0, 0, h, tL2, h, tL1, -h, tL1, -h, tL2, 0, 0, 0, 0)
        setTool(2, 0, 0, 2 * tB1, 0, 2 * tB1, tL2, tL2, tL2 + tB2, tL2, tL1, 0, tL1, 0, 0)
        setTool(3, 0, 0, tB2, -tB3, bar, -tB3, bar, -r, tB2, -r, 0, -tB1, 0, 0)
        setTool(4, 0, 0, t, -2 * tB1, bar, -2 * tB1, bar, -r, -tB1, -r, -t, -2 * tB1, 0, 0)
        setTool(5, 0, 0, -tL2, tB1, -tL2, tL1, -tB3, tL1, -tB3, tL2, 0, tB2, 0, 0)
        setTool(6, 0, 0, 2 * tB1, 0, 2 * tB1, -2 * tB2, bar, -2 * tB2, bar, -r, 0, -r, 0, 0)
        setTool(7, 0, 0, 0, 2 * tB1, tL2, 2 * tB1, tL2, tL1, 2 * tL2, tL1, 2 * tL2, 0, 0, 0)
    End Sub

    Private Sub setTool(ByVal i As Short, ByVal ParamArray xy() As Single)
        toolData1(i).Name = selTools(i)
        ReDim toolData1(i).ArData(6)
        For k As Short = 0 To 6
            ' Single values are narrowed to whole pixels, so h = 10 * tan(30 degrees), about 5.77,
            ' becomes 6, and t, about 3.46, becomes 3.
            toolData1(i).ArData(k) = New Point(xy(2 * k), xy(2 * k + 1))
        Next
    End Sub
    Sub showTool(ByVal t As String, ByVal Dnow As Single, ByVal Lnow As Single)
        Dim i As Short
        '*****do data****
        For i = 0 To 12
            ' t is a one-based tool number as text, "1" to "8" for the built-in names; Val(t)
            ' outside that range indexes past selTools. With no matching slot, pts keeps the
            ' previous outline.
            If toolData1(i).Name = selTools(Val(t) - 1) Then
                pts = toolData1(i).ArData
                Exit For
            End If
        Next i
        '*****end do data*********
        dy = (Dnow / 2 + frmMain.offHD) * frmMain.per
        dx = (Lnow + frmMain.offL) * frmMain.per

        For i = 0 To UBound(movePts)
            movePts(i).X = pts(i).X + dx
            movePts(i).Y = pts(i).Y + dy
            movePtsMR(i).X = movePts(i).X
            ' Reflects Y about offHD * per: with offHD * per = 20, a tip at Y 60 maps to 40 - 60 =
            ' -20.
            movePtsMR(i).Y = frmMain.offHD * frmMain.per - (movePts(i).Y - frmMain.offHD * frmMain.per)
        Next i
        ' The red shape is drawn on one side of the axis, while the other side's outline is traced
        ' in the background colour to remove an earlier image there.
        Select Case hindTool
            Case False
                If Not highSpeed Then
                    frmMain.gr.FillPolygon(Brushes.Red, movePts)
                Else
                    frmMain.gr1.FillPolygon(Brushes.Red, movePts)
                End If
                Dim otspen As New Pen(bkcolor, 2)
                If Not highSpeed Then
                    otspen.Alignment = Drawing2D.PenAlignment.Inset
                    frmMain.gr.DrawPolygon(otspen, movePtsMR)
                Else
                    otspen.Alignment = Drawing2D.PenAlignment.Outset
                    frmMain.gr1.DrawPolygon(otspen, movePtsMR)
                End If
            Case True
                If Not highSpeed Then
                    frmMain.gr.FillPolygon(Brushes.Red, movePtsMR)
                Else
                    frmMain.gr1.FillPolygon(Brushes.Red, movePtsMR)
                End If
                Dim otspen As New Pen(bkcolor, 2)
                If Not highSpeed Then
                    otspen.Alignment = Drawing2D.PenAlignment.Inset
                    frmMain.gr.DrawPolygon(otspen, movePts)
                Else
                    otspen.Alignment = Drawing2D.PenAlignment.Outset
                    frmMain.gr1.DrawPolygon(otspen, movePts)
                End If
        End Select

    End Sub
    Sub clearTool(ByVal t As String, ByVal Dnow As Single, ByVal Lnow As Single)

        Dim i As Short

        ' Uses the outline stored by the last showTool and ignores t, so Dnow and Lnow must match
        ' that call to hit the same pixels.
        dy = (Dnow / 2 + frmMain.offHD) * frmMain.per
        dx = (Lnow + frmMain.offL) * frmMain.per

        Select Case hindTool
            Case False
                For i = 0 To UBound(movePts)
                    movePts(i).X = pts(i).X + dx
                    movePts(i).Y = pts(i).Y + dy
                Next i
                Dim otspen As Pen
                If Not highSpeed Then
                    ' Only the outline is redrawn in the background colour; the pen is wider on
                    ' the normal path, 3 against 2.
                    otspen = New Pen(bkcolor, 3)
                    otspen.Alignment = Drawing2D.PenAlignment.Inset
                Else
                    otspen = New Pen(bkcolor, 2)
                    otspen.Alignment = Drawing2D.PenAlignment.Outset
                End If

                If Not highSpeed Then
                    frmMain.gr.DrawPolygon(otspen, movePts)
                Else
                    frmMain.gr1.DrawPolygon(otspen, movePts)
                End If
            Case True
                For i = 0 To UBound(movePts)
                    movePts(i).X = pts(i).X + dx
                    movePts(i).Y = pts(i).Y + dy
                    movePtsMR(i).X = movePts(i).X
                    movePtsMR(i).Y = frmMain.offHD * frmMain.per - (movePts(i).Y - frmMain.offHD * frmMain.per)
                Next i
                Dim otspen As Pen
                If Not highSpeed Then
                    otspen = New Pen(bkcolor, 3)
                    otspen.Alignment = Drawing2D.PenAlignment.Inset
                Else
                    otspen = New Pen(bkcolor, 2)
                    otspen.Alignment = Drawing2D.PenAlignment.Outset
                End If
                If Not highSpeed Then
                    frmMain.gr.DrawPolygon(otspen, movePtsMR)
                Else
                    frmMain.gr1.DrawPolygon(otspen, movePtsMR)
                End If
        End Select

    End Sub
    Sub moveTool(ByVal t As String, ByVal Dnow As Single, ByVal Lnow As Single)
        ' reset stops the move before drawing or during the wait; when it stops during the wait,
        ' the tool is left drawn.
        If reset Then Exit Sub
        showTool(t, Dnow, Lnow)
        If Not highSpeed Then
            frmMain.PictureBox1.Refresh()
        End If
        ' speedStep + 1 rounds of DoEvents form the pause that sets the animation speed while the
        ' UI stays responsive.
        For i As Short = 0 To speedStep
            My.Application.DoEvents()
            If reset Then Exit Sub
        Next
        clearTool(t, Dnow, Lnow)

    End Sub
    Sub hideTool(ByVal t As String, ByVal Dnow As Single, ByVal Lnow As Single)
        dy = (Dnow / 2 + frmMain.offHD) * frmMain.per
        dx = (Lnow + frmMain.offL) * frmMain.per
        Dim i As Short
        For i = 0 To UBound(movePts)
            movePts(i).X = pts(i).X + dx
            movePts(i).Y = pts(i).Y + dy
            movePtsMR(i).X = movePts(i).X
            movePtsMR(i).Y = frmMain.offHD * frmMain.per - (movePts(i).Y - frmMain.offHD * frmMain.per)
        Next i
        ' Fills the whole shape in the background colour instead of only tracing its outline.
        Dim drawBrush As New SolidBrush(bkcolor)
        Select Case hindTool
            Case False
                If Not highSpeed Then
                    frmMain.gr.FillPolygon(drawBrush, movePts)
                Else
                    frmMain.gr1.FillPolygon(drawBrush, movePts)
                End If
            Case True
                If Not highSpeed Then
                    frmMain.gr.FillPolygon(drawBrush, movePtsMR)
                Else
                    frmMain.gr1.FillPolygon(drawBrush, movePtsMR)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Same diameter-to-pixel mapping as dy in showTool; returns Object, since no type is declared.
    ''' </summary>
    Function D2Y(ByVal dnc As Single)
        D2Y = (dnc / 2 + frmMain.offHD) * frmMain.per
    End Function
    Function L2X(ByVal Lnc As Single)
        L2X = (Lnc + frmMain.offL) * frmMain.per
    End Function
    Private Sub getToolData()
        Const UBOUND As Integer = 6
        ' Without the file, slot 12 keeps whatever outline it already had.
        If Not System.IO.File.Exists(frmTool.strToolName) Then
            MsgBox("自定义刀具文件:" & frmTool.strToolName & vbCrLf & "不存在！以普通外园车刀代替用户自定义刀具。")
            Exit Sub
        End If
        Dim tstr As String = My.Computer.FileSystem.ReadAllText(frmTool.strToolName, _
                                                        System.Text.Encoding.Default)
        Dim toolInfo() As String
        toolInfo = Split(tstr, vbCrLf)
        Dim ptstmp(6) As Point
        Dim tptstr As String()
        ' The first seven lines must each have at least two space-separated tokens, or indexing
        ' throws. The first character of each token is dropped, and the second token gives X, the
        ' first Y. For example, tokens "a3" and "b7" give X 7, Y 3.
        For i As Short = 0 To UBOUND
            tptstr = Split(toolInfo(i), Chr(32))
            Dim tsngX As Single = tptstr(1).Substring(1)
            Dim tstrY As String = tptstr(0).Substring(1)
            ptstmp(i).X = tsngX
            ptstmp(i).Y = tstrY
        Next
        toolData1(12).ArData = ptstmp
    End Sub
End Class
