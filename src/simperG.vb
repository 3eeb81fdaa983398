''' <summary>
''' Dialog of sample lathe programs. Choosing an entry in ListBox1 writes a matching G-code listing
''' into TextBox1. Button1 hands that text to a new frmPrg stored as frmMain.frmPrg1 under the name
''' "temp". The shared ncType, read from settings when the dialog loads, picks the syntax each
''' sample is written in. Button1's colour tracks state: lime after a sample is written, light pink
''' once the text has been handed over.
''' </summary>
Public Class simperG


    
    Private Sub simperG_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Left is set to frmMain.Width rather than to frmMain's right edge, so the two forms line
        ' up only when frmMain sits at X=0. Otherwise the dialog is right-aligned to the screen: a
        ' 1280-pixel screen and a 300-pixel dialog give Left = 980.
        If (is_1024 = True) Then
            Me.Left = frmMain.Width
            Me.Top = 10
        Else
            Me.Top = 10
            Me.Left = My.Computer.Screen.Bounds.Width - Me.Width
        End If
        ' ncType is copied from My.Settings only here, so a setting changed while the dialog is
        ' open takes effect on its next load.
        ncType = My.Settings.nctype
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' Matching is on the exact item text, so an item whose text matches no case leaves
        ' TextBox1 unchanged. Each case first writes the default listing, then overwrites it when
        ' ncType selects another syntax.
        Select Case ListBox1.Text
            Case "G01演示"
                TextBox1.Text = "M03 S1500 T0101" + vbCrLf _
                    + "G00 X50 Z2" + vbCrLf _
                    + "G01 Z-70 F150" + vbCrLf _
                    + "G01 X70" + vbCrLf _
                    + "G01 Z-150" + vbCrLf _
                    + "G01 X81" + vbCrLf _
                    + "G00 X90 Z50" + vbCrLf _
                    + "M30"
                ' With ncType 3 the same path is written as G0/G1 without leading zeros, feed 0.15
                ' instead of 150, a T1 D1 tool call and M2 as the end code.
                If ncType = 3 Then
                    TextBox1.Text = "M3 S1500 T1 D1" + vbCrLf _
                        + "G0 X50 Z2" + vbCrLf _
                        + "G1 Z-70 F0.15" + vbCrLf _
                        + "G1 X70" + vbCrLf _
                        + "G1 Z-150" + vbCrLf _
                        + "G1 X85" + vbCrLf _
                        + "G0 X90 Z50" + vbCrLf _
                        + "M2"
                End If
            Case "G01园锥演示"
                TextBox1.Text = "M03 S1500 T0101" + vbCrLf _
                    + "G00 X20 Z2" + vbCrLf _
                    + "G01 Z0 F150" + vbCrLf _
                    + "G01 X50 Z-70" + vbCrLf _
                    + "G01 X70" + vbCrLf _
                    + "G01 Z-150" + vbCrLf _
                    + "G01 X81" + vbCrLf _
                    + "G00 X90 Z50" + vbCrLf _
                    + "M30"
                If ncType = 3 Then
                    TextBox1.Text = "M3 S1500 T1 D1" + vbCrLf _
                        + "G0 X20 Z2" + vbCrLf _
                        + "G1 Z0 F0.15" + vbCrLf _
                        + "G1 X50 Z-70" + vbCrLf _
                        + "G1 X70" + vbCrLf _
                        + "G1 Z-150" + vbCrLf _
                        + "G1 X81" + vbCrLf _
                        + "G0 X90 Z50" + vbCrLf _
                        + "M2"

                End If
            Case "G01倒角演示"
                TextBox1.Text = "M03 S1500 T0101" + vbCrLf _
                    + "G00 X48 Z1" + vbCrLf _
                    + "G01 Z-5 X60 F150" + vbCrLf _
                    + "G01 Z-125" + vbCrLf _
                    + "G01 X76" + vbCrLf _
                    + "G01 X80 Z-127" + vbCrLf _
                    + "G01 Z-150" + vbCrLf _
                    + "G00 X90 Z50" + vbCrLf _
                    + "M30"
                If ncType = 3 Then
                    TextBox1.Text = "M3 S1500 T1 D1" + vbCrLf _
                        + "G0 X48 Z1" + vbCrLf _
                        + "G1 Z-5 X60 F0.15" + vbCrLf _
                        + "G1 Z-125" + vbCrLf _
                        + "G1 X76" + vbCrLf _
                        + "G1 X80 Z-127" + vbCrLf _
                        + "G1 Z-150" + vbCrLf _
                        + "G0 X90 Z50" + vbCrLf _
                        + "M2"

                End If
            Case "G02演示"
                TextBox1.Text = "M03 S1500 T0101" + vbCrLf _
                    + "G00 X30 Z2" + vbCrLf _
                    + "G01 Z-85 F150" + vbCrLf _
                    + "G02 X80 Z-110 R25" + vbCrLf _
                    + "G01 Z-180" + vbCrLf _
                    + "G01 X85" + vbCrLf _
                    + "G00 X90 Z50" + vbCrLf _
                    + "M30"
                ' Besides the changes above, this syntax gives the arc radius as CR=25 instead of
                ' R25, as the G03 sample does too.
                If ncType = 3 Then
                    TextBox1.Text = "M3 S1500 T1 D1" + vbCrLf _
                        + "G0 X30 Z2" + vbCrLf _
                        + "G1 Z-85 F0.15" + vbCrLf _
                        + "G2 X80 Z-110 CR=25" + vbCrLf _
                        + "G1 Z-180" + vbCrLf _
                        + "G1 X85" + vbCrLf _
                        + "G0 X90 Z50" + vbCrLf _
                        + "M2"

                End If
            Case "G03演示"
                TextBox1.Text = "M03 S1500 T0101" + vbCrLf _
                    + "G00 X0 Z0" + vbCrLf _
                    + "G03 X80 Z-40 R40 F150" + vbCrLf _
                    + "G01 Z-100" + vbCrLf _
                    + "G01 X92" + vbCrLf _
                    + "G00 X90 Z50" + vbCrLf _
                    + "M30"
                If ncType = 3 Then
                    TextBox1.Text = "M3 S1500 T1 D1" + vbCrLf _
                        + "G0 X0 Z0" + vbCrLf _
                        + "G3 X80 Z-40 CR=40 F0.15" + vbCrLf _
                        + "G1 Z-100" + vbCrLf _
                        + "G1 X92" + vbCrLf _
                        + "G0 X90 Z50" + vbCrLf _
                        + "M2"

                End If

            Case "G02/G03倒园演示"
                TextBox1.Text = "M03 S1500 T0101" + vbCrLf _
                    + "G00 X30 Z2" + vbCrLf _
                    + "G01 Z-70 F150" + vbCrLf _
                    + "G02 X50 Z-80 R10" + vbCrLf _
                    + "G01 X60" + vbCrLf _
                    + "G01 Z-120" + vbCrLf _
                    + "G01 X70" + vbCrLf _
                    + "G03 X86 Z-128 R8" + vbCrLf _
                    + "G01 Z-150" + vbCrLf _
                    + "G01 X88" + vbCrLf _
                    + "G00 X90 Z50" + vbCrLf _
                    + "M30"
                ' This syntax writes both corner fillets as RND= on straight moves instead of
                ' separate G02/G03 arcs, so its listing has 10 lines against the default's 12.
                If ncType = 3 Then
                    TextBox1.Text = "M03 S1500 T1 D1" + vbCrLf _
                        + "G0 X30 Z2" + vbCrLf _
                        + "G1 Z-80 RND=10 F0.15" + vbCrLf _
                        + "G1 X60" + vbCrLf _
                        + "G1 Z-120" + vbCrLf _
                        + "G1 X86 RND=8" + vbCrLf _
                        + "G1 Z-150" + vbCrLf _
                        + "G1 X88" + vbCrLf _
                        + "G0 X90 Z50" + vbCrLf _
                        + "M2"

                End If

            ' Three outcomes: ncType 2 swaps G94/G90 for G81/G80 and repeats Z on every pass,
            ' ncType 3 gets only a message line instead of code, and any other value keeps the
            ' default.
            Case "单一固定循环演示"
                TextBox1.Text = "M03 S1500 T0101" + vbCrLf _
                    + "G00 X90 Z2" + vbCrLf _
                    + "G94 X0 Z0 F150" + vbCrLf _
                    + "G90 X80 Z-150 F150" + vbCrLf _
                    + "X70" + vbCrLf _
                    + "G90 X60 Z-70" + vbCrLf _
                    + "X51" + vbCrLf _
                    + "G00 X90 Z50" + vbCrLf _
                    + "M30"
                If ncType = 2 Then
                    TextBox1.Text = "M03 S1500 T0101" + vbCrLf _
                        + "G00 X90 Z2" + vbCrLf _
                        + "G81 X0 Z0 F150" + vbCrLf _
                        + "G80 X80 Z-150 F150" + vbCrLf _
                        + "X70 Z-150" + vbCrLf _
                        + "G80 X60 Z-70" + vbCrLf _
                        + "X51 Z-70" + vbCrLf _
                        + "G00 X90 Z50" + vbCrLf _
                        + "M30"
                End If
                If ncType = 3 Then
                    TextBox1.Text = "(西门子没有单一固定循环指令。)"

                End If
        End Select
        ' This runs even when no case matched, so the button can turn lime while TextBox1 still
        ' holds the previous text.
        Button1.BackColor = Color.Lime
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Each click replaces frmMain.frmPrg1 with a fresh frmPrg instead of reusing the old one.
        frmMain.frmPrg1 = New frmPrg
        ' The text is read at click time, so edits typed into TextBox1 after choosing a sample are
        ' included.
        frmMain.frmPrg1.prgLines = TextBox1.Text
        ' subPrg_980.main takes the folder for called subprograms from this name, so with "temp"
        ' the folder comes from resolving that name against the current directory.
        frmMain.frmPrg1.prgFileName = "temp"
        Button1.BackColor = Color.LightPink
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
