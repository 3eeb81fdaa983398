''' <summary>
''' Converts a cutter-location text file (.cls) into a lathe G-code program whose word formats
''' depend on the global controller selector ncType. The form load opens a file dialog, and its
''' FileOk handler loads the file into TextBox1. Button1_Click walks the lines in order and appends
''' output to txtG. It calls Gline for each GOTO and GOHOME move. Motion type, arc radius, thread
''' lead and feed mode are held in form fields between records, so an earlier record such as RAPID,
''' CIRCLE or THREAD shapes the next move line, after which Gline resets the motion to linear.
''' Button2 and the save dialog write TextBox1, which then holds the output, to a text file.
''' </summary>
Public Class frmUG
    Dim txtLines() As String
    ''' <summary>
    ''' Output program being built; each run of Button1_Click resets it.
    ''' </summary>
    Dim txtG As String = ""
    ''' <summary>
    ''' Motion type for the next Gline call: 0 rapid, 1 linear, 2 and 3 arcs, 4 thread.
    ''' </summary>
    Dim GType As Int16
    Dim TNumber As String
    ''' <summary>
    ''' Feed mode from the last FEDRAT record that named one (True per minute, False per
    ''' revolution); starts False, so a bare numeric feed before any mode gives per-revolution
    ''' codes.
    ''' </summary>
    Dim mmpm As Boolean
    ''' <summary>
    ''' Arc radius from the last CIRCLE record, used only when the next move is an arc.
    ''' </summary>
    Dim strR As String
    ''' <summary>
    ''' Thread lead from the last THREAD record that named PITCH or LEAD.
    ''' </summary>
    Dim StrLead As String
    Dim ugFileName As String
    Public Sub openFile()
        ' The dialog result is ignored; the file is read only in the FileOk handler, which runs
        ' only if the user accepts a file.
        OpenFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath & "\prg"
        OpenFileDialog1.Filter = "UG NX刀轨文件 (*.cls)|*.cls;*.CLS|文本文件 (*.txt)|*.txt|All files (*.*)|*.*"
        OpenFileDialog1.ShowDialog()
    End Sub

    Private Sub frmUG_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        openFile()
        ' For ncType 1 and 3 the fixed tool box is given the same format the converter emits for
        ' tool 1 on those controllers (T11 and T1 D1).
        Select Case ncType
            Case 0
                Label2.Text = "GSK980TA-TDa"
            Case 1
                Label2.Text = "GSK928TC/TE"
                TextBox4.Text = "T11"
            Case 2
                Label2.Text = "华中世纪星"
            Case 3
                Label2.Text = "西门子801-802"
                TextBox4.Text = "T1 D1"
            Case 4
                Label2.Text = "FANUC Oi"
            Case 5
                Label2.Text = "FANUC OTD"
            Case 6
                Label2.Text = "KND"
            Case 7
                Label2.Text = "标准常规数控"
            Case 8
                Label2.Text = "GSK928TEa"
        End Select
    End Sub


    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ugFileName = OpenFileDialog1.FileName
        ' Read as UTF-8, while the save handler writes with the system default encoding.
        Dim s As String = My.Computer.FileSystem.ReadAllText(ugFileName, System.Text.Encoding.UTF8)
        TextBox1.Text = s
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

    End Sub

    Private Sub CheckBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.Click
        ' Header boxes are enabled only while the header option is ticked; Button1_Click reads the
        ' check box itself, not the enabled state.
        If CheckBox1.Checked = False Then
            TextBox2.Enabled = False
            TextBox3.Enabled = False
        Else
            TextBox2.Enabled = True
            TextBox3.Enabled = True
        End If

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Int16
        txtLines = TextBox1.Lines
        ' Each conversion starts a new program.
        txtG = ""
        If CheckBox1.Checked = True Then
            ' Header is the two trimmed boxes joined by one space, as the first program line.
            txtG = Trim(TextBox2.Text) & " " & Trim(TextBox3.Text) & vbCrLf
        End If
        If CheckBox2.Checked = True Then
            ' When this fixed tool line is used, TOOLNO, TURRET and SPINDL records are all ignored
            ' below.
            txtG &= TextBox4.Text & vbCrLf
        End If
        For i = 0 To UBound(txtLines)
            If Microsoft.VisualBasic.Left(txtLines(i), 5) = "PAINT" Then Continue For
            If txtLines(i) = "RAPID" Then
                GType = 0
            End If
            ' The end code is added without a line break, and only when END-OF-PATH is in the last
            ' three lines.
            If i >= UBound(txtLines) - 2 AndAlso txtLines(i) = "END-OF-PATH" Then
                If ncType = 3 Then
                    txtG &= "M2"
                Else
                    txtG &= "M30"
                End If
            End If
            ' Records split at "/"; a line with no "/" gives one element, and element 1 is read
            ' only after a keyword match.
            Dim splitstring() As String = Split(txtLines(i), "/")
            ' Example: FEDRAT/MMPM,250.0 gives G98 F250.0 (G94 for ncType 2 or 3) and sets
            ' per-minute mode; FEDRAT/0.2 then reuses that mode and gives G98 F0.2.
            If splitstring(0) = "FEDRAT" Then
                Dim splitFedrat() As String = Split(splitstring(1), ",")
                If splitFedrat(0) = "MMPM" Then
                    mmpm = True
                    If ncType = 2 Or ncType = 3 Then
                        txtG &= "G94" & " F" & splitFedrat(1) & vbCrLf
                    Else
                        txtG &= "G98" & " F" & splitFedrat(1) & vbCrLf
                    End If
                End If
                If splitFedrat(0) = "MMPR" Then
                    mmpm = False
                    If ncType = 2 Or ncType = 3 Then
                        txtG &= "G95" & " F" & splitFedrat(1) & vbCrLf
                    Else
                        txtG &= "G99" & " F" & splitFedrat(1) & vbCrLf
                    End If
                End If
                If IsNumeric(splitFedrat(0)) = True Then
                    If mmpm = True Then
                        If ncType = 2 Or ncType = 3 Then
                            txtG &= "G94" & " F" & splitFedrat(0) & vbCrLf
                        Else
                            txtG &= "G98" & " F" & splitFedrat(0) & vbCrLf
                        End If

                    Else
                        If ncType = 2 Or ncType = 3 Then
                            txtG &= "G95" & " F" & splitFedrat(0) & vbCrLf
                        Else
                            txtG &= "G99" & " F" & splitFedrat(0) & vbCrLf
                        End If

                    End If
                End If
            End If
            If CheckBox2.Checked = False Then
                If splitstring(0) = "TOOLNO" Then
                    Select Case ncType
                        Case 3
                            txtG &= "T" & splitstring(1) & " D" & splitstring(1) & vbCrLf
                        Case 1
                            txtG &= "T" & splitstring(1) & splitstring(1) & vbCrLf
                        Case Else
                            ' Tool and offset share the number, for example TOOLNO/3 gives T0303,
                            ' while ncType 1 gives T33 and ncType 3 gives T3 D3.
                            txtG &= "T0" & splitstring(1) & "0" & splitstring(1) & vbCrLf
                    End Select
                End If
                If splitstring(0) = "TURRET" Then
                    Dim splitTurret() As String = Split(splitstring(1), ",")
                    ' A TURRET record without a second field is skipped; Continue For is harmless
                    ' here because no later keyword can match this line.
                    If UBound(splitTurret) < 1 Then Continue For
                    If IsNumeric(splitTurret(1)) = True Then
                        Select Case ncType
                            Case 3
                                txtG &= "T" & splitTurret(1) & " D" & splitTurret(1) & vbCrLf
                            Case 1
                                txtG &= "T" & splitTurret(1) & splitTurret(1) & vbCrLf
                            Case Else
                                txtG &= "T0" & splitTurret(1) & "0" & splitTurret(1) & vbCrLf
                        End Select
                    End If
                End If
            End If
            If CheckBox2.Checked = False Then
                If splitstring(0) = "SPINDL" Then
                    Dim splitSpindle() As String = Split(splitstring(1), ",")
                    ' A SPINDL record with no speed field, such as SPINDL/OFF, is skipped.
                    If UBound(splitSpindle) < 1 Then Continue For
                    Dim GCode, CodeS As String
                    ' RPM selects constant speed (G97); any other first field selects constant
                    ' surface speed (G96) with the same S value.
                    If splitSpindle(0) = "RPM" Then
                        GCode = "G97"

                    Else
                        GCode = "G96"
                    End If
                    CodeS = splitSpindle(1)
                    If ncType = 3 Then
                        txtG &= "M3 " & GCode & " S" & CodeS & vbCrLf
                    Else
                        txtG &= "M03 " & GCode & " S" & CodeS & vbCrLf
                    End If

                End If
            End If

            If splitstring(0) = "CIRCLE" Then
                Dim strCenter() As String = Split(splitstring(1), ",")
                ' Field 6 is taken as the arc radius; fields 4 or 5 give the rotation sense
                ' depending on which axis plane RadioZM selects.
                strR = strCenter(6)
                If RadioZM.Checked = True Then
                    ' Only the first four characters are compared, so 1.000000 gives G2 and
                    ' -1.000000 gives G3; any other value leaves GType unchanged.
                    If Microsoft.VisualBasic.Left(strCenter(4), 4) = "1.00" Then
                        GType = 2
                    End If
                    If Microsoft.VisualBasic.Left(strCenter(4), 4) = "-1.0" Then
                        GType = 3
                    End If
                Else
                    If Microsoft.VisualBasic.Left(strCenter(5), 4) = "1.00" Then
                        GType = 2
                    End If
                    If Microsoft.VisualBasic.Left(strCenter(5), 4) = "-1.0" Then
                        GType = 3
                    End If
                End If
            End If
            If splitstring(0) = "THREAD" Then
                ' Only the next move becomes a thread move, since Gline resets GType afterwards.
                GType = 4
                Dim splitLead() As String = Split(splitstring(1), ",")
                ' Field 2 is taken as the lead when field 1 names it (PITCH or LEAD). Otherwise
                ' StrLead keeps the value from the previous THREAD record.
                If splitLead(1) = "PITCH" Or splitLead(1) = "LEAD" Then
                    StrLead = splitLead(2)
                End If
            End If
            If splitstring(0) = "GOTO" Then
                Gline(splitstring(1))
            End If
            If splitstring(0) = "GOHOME" Then
                ' GOHOME is always emitted as a rapid move.
                GType = 0
                Gline(splitstring(1))
            End If
        Next
        TextBox1.Text = ""
        ' The input text is replaced by the output, so Save writes the generated program.
        TextBox1.Text = txtG
    End Sub
    ''' <summary>
    ''' Formats one move from a comma-separated coordinate triple, using and then clearing the
    ''' motion state set by earlier records.
    ''' </summary>
    Public Sub Gline(ByVal strL As String)
        Dim StrX, StrZ, StrLine As String
        Dim PreLine() As String = Split(strL, ",")
        StrLine = ""
        Select Case GType
            Case 0
                If ncType = 3 Then
                    StrLine = "G0 "
                Else
                    StrLine = "G00 "
                End If

            Case 1
                If ncType = 3 Then
                    StrLine = "G1 "
                Else
                    StrLine = "G01 "
                End If
            Case 2
                If ncType = 3 Then
                    StrLine = "G2 "
                Else
                    StrLine = "G02 "
                End If
            Case 3
                If ncType = 3 Then
                    StrLine = "G3 "
                Else
                    StrLine = "G03 "
                End If
            Case 4
                ' Thread code is G33 for ncType 1, 3 and 8 and G32 for the rest.
                If ncType = 3 Or ncType = 1 Or ncType = 8 Then
                    StrLine = "G33 "
                Else
                    StrLine = "G32 "
                End If
        End Select

        ' X is doubled to a diameter value. Example with RadioZM: 10.0,0,-5.0 gives X20 Z-5;
        ' otherwise -5.0,10.0,0 gives the same line.
        If RadioZM.Checked = True Then
            StrX = Val(PreLine(0) * 2)
            StrZ = Val(PreLine(2))
        Else
            StrX = Val(PreLine(1) * 2)
            StrZ = Val(PreLine(0))
        End If
        StrLine &= "X" & StrX & " Z" & StrZ
        If GType = 2 Or GType = 3 Then
            If ncType = 3 Then
                ' The radius is the one from the most recent CIRCLE record.
                StrLine &= " CR=" & strR
            Else
                StrLine &= " R" & strR
            End If
        End If
        If GType = 4 Then
            If ncType = 3 Then
                ' Lead word is K for ncType 3, P for ncType 1 and 8, and F otherwise.
                StrLine &= " K" & StrLead
            ElseIf ncType = 1 Or ncType = 8 Then
                StrLine &= " P" & StrLead
            Else
                StrLine &= " F" & StrLead
            End If

        End If
        txtG &= StrLine & vbCrLf
        ' Later GOTO moves are linear feeds until a RAPID, CIRCLE, THREAD or GOHOME record changes
        ' GType again.
        GType = 1

    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged

    End Sub

    Private Sub CheckBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.Click
        If CheckBox2.Checked = False Then
            TextBox4.Enabled = False
        Else
            TextBox4.Enabled = True
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Suggests the opened file's name, with a .cls or .CLS extension removed, as the default
        ' save name.
        Dim strN() As String = Split(ugFileName, "\")
        Dim strName As String
        strName = strN(UBound(strN))
        If Microsoft.VisualBasic.Right(strName, 4) = ".cls" Or Microsoft.VisualBasic.Right(strName, 4) = ".CLS" Then strName = Microsoft.VisualBasic.Left(strName, strName.Length - 4)
        SaveFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath & "\Prg"
        SaveFileDialog1.Filter = "文本文件 (*.txt)|*.txt|All files (*.*)|*.*"
        SaveFileDialog1.FileName = strName
        SaveFileDialog1.ShowDialog()
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        Dim FileName As String = SaveFileDialog1.FileName
        ' Overwrites any existing file (append is False) with the current TextBox1 text.
        My.Computer.FileSystem.WriteAllText(FileName, TextBox1.Text, False, System.Text.Encoding.Default)
        MsgBox("程序已保存在" & FileName)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Opens the help form without blocking this one.
        frmUGHlp.Show()
    End Sub

End Class
