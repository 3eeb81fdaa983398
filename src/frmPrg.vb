''' <summary>
''' Edits, formats, checks and runs a CNC program text for the controller dialect chosen by the
''' nctype setting. Text enters TextBox1 from a file, is rewritten by a dialect formatter class when
''' saved, written back by writePrg and copied into prgLines. runPrg splits prgLines and hands the
''' lines one by one to the object it stores in ln, while updating frmMain's display and pausing
''' between lines. The spacing functions (doSpace, doSpace_2010, dospace_8, hzCheck, isAdress) and
''' the four check routines depend on ncType, which Load must set first. Much of the state they
''' share (ncType, Esp, endPrg, reset, speedStep) is not declared in this class.
''' </summary>
Public Class frmPrg
    Public openF As Boolean  '是否需要在显示窗口时打开文件
    ''' <summary>
    ''' Full path of the program file. An empty string means there is no file yet: 保存 then opens the
    ''' save dialog, the encoding radio buttons do nothing, and 删除 only clears the window. The field
    ''' starts as Nothing, and VB's = treats Nothing as equal to "", so these tests also hold before
    ''' any file is chosen.
    ''' </summary>
    Public prgFileName As String
    ''' <summary>
    ''' The text runPrg executes. Apart from being cleared, it changes only when a file is read or a
    ''' save succeeds, so edits typed into TextBox1 do not reach a run until they are saved.
    ''' </summary>
    Public prgLines As String
    ''' <summary>
    ''' prgLines split on CrLf by runPrg. Element i holds line i + 1 of the program.
    ''' </summary>
    Public prgLns() As String
    ''' <summary>
    ''' Index into prgLns of the line runPrg is handling. It is the For loop variable itself, so
    ''' other code can read the current line while a run is in progress. removeData sets it back to
    ''' 0.
    ''' </summary>
    Public runNumber As Short
    ''' <summary>
    ''' Set True just before runPrg's line loop starts. It is set False after the loop ends through
    ''' Esp, endPrg or the last line, and by removeData after an exception.
    ''' </summary>
    Public isRunning As Boolean
    ''' <summary>
    ''' Recomputed before every line from frmMain.workType. When workType is 2, runPrg stays in a
    ''' DoEvents loop after each executed line until this field is cleared from outside runPrg or
    ''' Esp is set.
    ''' </summary>
    Public Waiting As Boolean
    ''' <summary>
    ''' Holds the line object runPrg creates for the chosen dialect. runPrg sets its cmdline and
    ''' calls docmdline and Main on it. removeData and the reset branch of runPrg set it to Nothing.
    ''' </summary>
    Public ln
    ''' <summary>
    ''' Set True by GskCheck, Check_8, FncCheck and SmsCheck when they find an error. Button2_Click
    ''' reads it after formatting and always sets it back to False.
    ''' </summary>
    Private checkErr As Boolean

    ''' <summary>
    ''' Designer constructor and the one used when no file is given. TextBox1 starts empty and
    ''' prgFileName stays Nothing, which counts as "no file" in the checks below.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Loads the named file as the window is created. The text goes into both prgLines and
    ''' TextBox1, so it can be run at once without a save. A missing or unreadable file throws from
    ''' the constructor itself, before the window exists.
    ''' </summary>
    Public Sub New(ByVal fname As String)
        '外部文件名打开 
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        prgFileName = fname
        ' ReadAllText without an encoding detects a byte-order mark and otherwise reads UTF-8.
        ' The text box gets the same text, so 保存 writes the program back as it was read.
        Dim prgTxt As String = My.Computer.FileSystem.ReadAllText(prgFileName)
        prgLines = prgTxt
        TextBox1.Text = prgTxt
    End Sub

    '保存文件并格式化（设置处理用辅助窗口）
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '保存文件并格式化
        Dim myObj As Object
        ' The formatters and runPrg split lines on CrLf; a text box may hold bare LF line ends.
        TextBox1.Text = Join(TextBox1.Lines, vbCrLf)
        ' 保存 handler. The formatter class chosen by ncType rewrites TextBox1 and may report an
        ' error. The form's own checkErr can then also cancel the save, and the text is finally
        ' written to the file, through the save dialog if there is no name yet. myObj is an
        ' Object, so main and checkErr are bound late, at run time. Types 0, 5 and 7 share
        ' ClsFmtPrg0. An ncType not listed, such as 6, leaves the text unformatted and goes
        ' straight to the checkErr test.
        Select Case ncType
            Case 0, 5, 7
                myObj = New ClsFmtPrg0(TextBox1.Text)
                TextBox1.Text = myObj.main
                ' The formatted text is put into TextBox1 before the error flag is read. On error
                ' the window therefore shows the formatted text while the file on disk stays as it
                ' was.
                If myObj.checkErr Then
                    Return
                End If
            Case 8
                myObj = New ClsFmtPrg8(TextBox1.Text)
                TextBox1.Text = myObj.main
                If myObj.checkErr Then
                    Return
                End If
            Case 1
                myObj = New ClsFmtPrg1(TextBox1.Text)
                TextBox1.Text = myObj.main
                If myObj.checkErr Then
                    Return
                End If
            Case 2
                myObj = New ClsFmtPrg2(TextBox1.Text)
                TextBox1.Text = myObj.main
                If myObj.checkErr Then
                    Return
                End If
            ' For types 3 and 4 the formatter's checkErr is not read, so only the form's own flag
            ' below can stop their save.
            Case 3
                myObj = New ClsFmtPrg3(TextBox1.Text)
                TextBox1.Text = myObj.main
            Case 4
                myObj = New ClsFmtPrg4(TextBox1.Text)
                TextBox1.Text = myObj.main
        End Select

        ' This checkErr is the form's flag from the check routines, not the formatter's. For types
        ' 0, 1, 2, 6, 7 and 8 a set flag cancels the save. For types 3, 4 and 5 the flag is only
        ' cleared and saving goes on. In both cases it starts False for the next save.
        If checkErr = True Then
            If ncType = 0 Or ncType = 1 Or ncType = 2 Or ncType = 8 Or ncType = 6 Or ncType = 7 Then
                checkErr = False
                Return
            Else
                checkErr = False
            End If
        End If
        myObj = Nothing

        '检查完重新保存文件
        On Error GoTo FileSaveErr
        ' With no file name, SaveFileDialog1_FileOk does the writing, so this method returns right
        ' after ShowDialog. The text is locked again whether the dialog was confirmed or
        ' cancelled.
        If prgFileName = "" Then
            '未定义程序名，调用保存对话框
            SaveFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath & "\Prg"
            SaveFileDialog1.ShowDialog()
            TextBox1.ReadOnly = True
            Return
        End If

        writePrg()
        MsgBox("程序已保存在" & prgFileName)
        TextBox1.ReadOnly = True
        ' After a successful write the saved text becomes prgLines, so the next run uses exactly
        ' what was written.
        prgLines = TextBox1.Text
        Return
' Reached only through On Error, when writePrg or a later line fails. TextBox1 then stays editable
' and prgLines keeps its earlier text.
FileSaveErr:
        MsgBox("文件保存失败，磁盘可能无法写入。")
    End Sub

    ''' <summary>
    ''' Writes the text to prgFileName, replacing the file, in the encoding chosen in the window.
    ''' </summary>
    Private Sub writePrg()
        ' RadioButton1 selects Encoding.Default. Otherwise UTF-8 is used, the same pair the open
        ' and radio handlers read with, so a file read in one encoding is written back in it.
        If RadioButton1.Checked Then
            My.Computer.FileSystem.WriteAllText(prgFileName, TextBox1.Text, False, System.Text.Encoding.Default)
        Else
            My.Computer.FileSystem.WriteAllText(prgFileName, TextBox1.Text, False, System.Text.Encoding.UTF8)
        End If
    End Sub

    ''' <summary>
    ''' Runs only when the dialog is confirmed. The text is written as 保存 writes it.
    ''' </summary>
    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        ' prgFileName is stored before the write. Even when the write fails and the error message
        ' shows, the new path is kept, and later saves write to it without the dialog.
        On Error GoTo FileSaveErr
        prgFileName = SaveFileDialog1.FileName
        writePrg()
        MsgBox("程序已保存在" & prgFileName)
        prgLines = TextBox1.Text
        ' Only the name part of the path goes into the title bar.
        Dim fi As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(prgFileName)
        Dim fname As String = fi.Name
        Me.Text = "当前文件:" & fname
        Return
FileSaveErr:
        MsgBox("文件保存失败，磁盘可能无法写入。")
    End Sub


    ''' <summary>
    ''' Hides rather than closes, so the text, prgLines and file name are still there when the
    ''' window is shown again.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Only shows the dialog. Loading happens in OpenFileDialog1_FileOk, and cancelling leaves the
    ''' current text and prgLines as they were.
    ''' </summary>
    Public Sub openFile() '从开始菜单开始打开文件
        OpenFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath & "\prg"
        OpenFileDialog1.ShowDialog()
    End Sub

    '检查后运行程序
    Public Sub runPrg()

        ' The interpreter is kept in the field ln, where the cycle classes' doEsp reach it.
        Try
            ' Run loop: each usable line is shown in frmMain with its neighbours, handed to ln and
            ' followed by a paced pause. The loop stops on reset, endPrg or Esp, and workType 2
            ' holds after each line. Any exception is shown and removeData unloads the program.
            ' Split on an empty or Nothing prgLines gives one empty element, which the skip test
            ' passes over, so such a run goes straight to the finished message.
            prgLns = Split(prgLines, vbCrLf)
            isRunning = True
            ' The setting is read directly here rather than through ncType. Types 3 and 4 set
            ' lineAll.mG_98 to "99" and every other case sets "98". Types 5, 6 and 7 use the same
            ' class as type 0, and any value not listed falls back to Line_Gsk980.
            Select Case My.Settings.nctype
                Case 0
                    ln = New Line_GSK980New
                    lineAll.mG_98 = "98" '调用Drill980版本时设置固定循环速度sys var450s文字串
                Case 1
                    ln = New line_Gsk928New
                    lineAll.mG_98 = "98"
                Case 8
                    ln = New Line_Gsk928TEaNew
                    lineAll.mG_98 = "98"
                Case 2
                    ln = New line_HncNew
                    lineAll.mG_98 = "98" '调用Drill980版本时设置固定循环速度sys var450s文字串
                Case 3
                    ln = New line_SmsNew
                    lineAll.mG_98 = "99" '设置固定循环速度sys var450s文字串
                    lineAll.mF = 0.15
                Case 4
                    ln = New line_FanucNew
                    lineAll.mG_98 = "99" '设置固定循环速度sys var450s文字串
                    Line_Gsk980.mF = 0.15
                Case 5, 6, 7
                    ln = New Line_GSK980New
                    lineAll.mG_98 = "98"
                Case Else
                    ln = New Line_Gsk980
                    lineAll.mG_98 = "98" '调用Drill980版本时设置固定循环速度sys var450s文字串
            End Select

            frmMain.Focus()   '设置鼠标停留在主窗口
            'runNumber标记正在处理的行
            For runNumber = 0 To UBound(prgLns)

                ' reset is tested before every line. When it is set, the run references on frmMain
                ' and on its frmPrg1 are dropped and the G65 flags on Line_Gsk980 cleared. The
                ' method then returns, so none of the end-of-run messages below are shown.
                If reset Then
                    frmMain.subPrg_980_1 = Nothing
                    frmMain.frmPrg1.ln = Nothing
                    frmMain.frmPrg_sub = Nothing
                    frmMain.frmPrg1.prgLns = Nothing
                    If frmMain.frmPrg1.prgLines IsNot Nothing Then
                        frmMain.frmPrg1.prgLines = Nothing
                    End If
                    Line_Gsk980.isG65 = False
                    Line_Gsk980.isG65_Oi = False
                    Line_Gsk980.isG65 = False
                    Line_Gsk980.isG65_Oi = False
                    Return
                End If

                ' Waiting is re-armed for each line, so in workType 2 every executed line needs
                ' its own release. Skipped lines never reach the wait loop.
                If frmMain.workType = 2 Then
                    Waiting = True
                Else
                    Waiting = False
                End If

                ' Empty lines and lines starting with "/", ";" or "(" are skipped without display,
                ' interpretation or pause. The test uses the raw line, so a line that begins with
                ' a space is not skipped.
                If prgLns(runNumber) = "" Or Strings.Left(prgLns(runNumber), 1) = "/" Or Strings.Left(prgLns(runNumber), 1) = ";" Or Strings.Left(prgLns(runNumber), 1) = "(" Then
                    Continue For
                End If
                ln.cmdline = prgLns(runNumber)

                ' TextBox2 shows the previous, current and next line. For the first line a leading
                ' vbCrLf keeps the current line on the middle row, and for the last line lblLine
                ' is hidden. With UBound 4, runNumber 0 shows a blank row then rows 0 and 1,
                ' runNumber 1 to 3 show r - 1, r and r + 1, and runNumber 4 shows rows 3 and 4.
                If runNumber = 0 Then
                    frmMain.TextBox2.Text = vbCrLf & prgLns(runNumber) & vbCrLf & prgLns(runNumber + 1)
                    frmMain.lblLine.Text = prgLns(runNumber)
                End If
                If runNumber > 0 And runNumber < UBound(prgLns) Then
                    frmMain.TextBox2.Text = prgLns(runNumber - 1) & vbCrLf & prgLns(runNumber) & vbCrLf & prgLns(runNumber + 1)
                    frmMain.lblLine.Visible = True
                    frmMain.lblLine.Text = prgLns(runNumber)
                End If
                If runNumber = UBound(prgLns) Then
                    frmMain.TextBox2.Text = prgLns(runNumber - 1) & vbCrLf & prgLns(runNumber)
                    frmMain.lblLine.Visible = False
                End If

                ' docmdline runs before the first endPrg test. If endPrg is already True after it,
                ' Main is not called for this line. endPrg is tested again after Main, before any
                ' pause.
                ln.docmdline()


                If endPrg = True Then
                    Exit For
                Else
                    ln.Main()

                    If endPrg = True Then
                        Exit For

                    Else
                        ' Each line is followed by speedStep + 1 passes of DoEvents and Adr.Pause.
                        ' With speedStep 0 there is still one pass, and a larger value slows the
                        ' run. DoEvents lets pending window messages run inside this method,
                        ' between lines.
                        For j As Short = 0 To speedStep
                            My.Application.DoEvents()
                            Adr.Pause()
                        Next
                    End If
                End If

                ' Esp is tested after the pause and again inside the wait loop, so a stop takes
                ' effect at the next line boundary or while the run is held.
                If Esp = True Then
                    Exit For
                End If

                ' While held, Command4 is kept enabled and lime and DoEvents keeps running. Exit
                ' For inside this Do leaves the outer line loop, not just the wait.
                Do While Waiting
                    frmMain.Command4.Enabled = True
                    frmMain.Command4.BackColor = Color.Lime
                    My.Application.DoEvents()
                    If Esp = True Then
                        Exit For
                    End If
                Loop

            Next runNumber

            ' After the loop, Esp selects the stop messages. When both EspMsg and resetMsg are
            ' set, the reset text wins because it is written second. A loop that ended by endPrg
            ' or after the last line shows the finished message and re-enables Command4.
            If Esp = True Then
                If EspMsg = True Then
                    frmMain.TextBox2.Text = "程序紧急停止！重新运行请点击" & vbCrLf & vbCrLf & _
                    "《恢复》《刀具回参考点》。"
                    frmMain.lblLine.Text = "**************************"
                End If
                If resetMsg = True Then
                    frmMain.TextBox2.Text = "系统复位！重新运行请点击" & vbCrLf & vbCrLf & _
                    "《刀具回参考点》，可重新选择程序。"
                    frmMain.lblLine.Text = "**************************"
                End If
            Else
                frmMain.TextBox2.Text = vbCrLf & vbCrLf & "程序运行结束！"
                frmMain.lblLine.Text = "**************"
                frmMain.Command4.Enabled = True
                frmMain.Command4.BackColor = Color.Lime
            End If

            ' Not reached on the reset path, which returns from inside the loop, nor after an
            ' exception, where removeData clears the flag instead.
            isRunning = False
        Catch ex As System.Exception
            ' An exception from the line object or the display code is shown as its message.
            ' removeData then drops the program, so one has to be chosen again.
            Dim str As String = ex.Message.ToString
            MsgBox(str)
            Call removeData()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the chosen file in the encoding set by the radio buttons, locks the text and copies it
    ''' into prgLines, so it can be run without saving. The title then shows the bare file name.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        prgFileName = OpenFileDialog1.FileName
        Dim prgTxt As String
        If RadioButton1.Checked Then
            prgTxt = My.Computer.FileSystem.ReadAllText(prgFileName, System.Text.Encoding.Default)
        Else
            prgTxt = My.Computer.FileSystem.ReadAllText(prgFileName, System.Text.Encoding.UTF8)
        End If
        TextBox1.Text = prgTxt
        Me.TextBox1.ReadOnly = True
        prgLines = TextBox1.Text
        Dim fi As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(prgFileName)
        Dim fname As String = fi.Name
        Me.Text = "当前文件:" & fname
    End Sub
    ''' <summary>
    ''' Unlocks TextBox1 for editing. Opening through the dialog, saving and re-reading with the
    ''' radio buttons all lock it again.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TextBox1.ReadOnly = False
    End Sub

    ''' <summary>
    ''' Runs on every activation. Type 8 text depends on the lowercase r and if/then/else that
    ''' dospace_8 produces and Check_8 accepts, so casing is forced back to Normal and CheckBox1
    ''' unchecked each time.
    ''' </summary>
    Private Sub frmPrg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If ncType = 8 Then
            TextBox1.CharacterCasing = CharacterCasing.Normal
            CheckBox1.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Re-enables frmMain.mf1 and frmMain.mf2 whenever this window closes.
    ''' </summary>
    Private Sub frmPrg_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        frmMain.mf1.Enabled = True
        frmMain.mf2.Enabled = True
    End Sub

    ''' <summary>
    ''' Deletes the program file and clears the window. With no file name only the window is
    ''' cleared. If DeleteFile fails, the jump skips the clearing lines, so the text, the name and
    ''' prgLines stay as they were.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If prgFileName <> "" Then
            On Error GoTo DeleteErr
            My.Computer.FileSystem.DeleteFile(prgFileName)
        End If
        Me.TextBox1.Text = ""
        prgFileName = ""
        prgLines = ""
        Return
DeleteErr:
        MsgBox("文件无法删除！")
    End Sub

    ''' <summary>
    ''' Disposes the window and then re-enables the same two frmMain items that FormClosed does.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Dispose()
        Me.Close()
        frmMain.mf1.Enabled = True
        frmMain.mf2.Enabled = True
    End Sub

    ''' <summary>
    ''' On 1024-wide layouts (is_1024) the window is placed beside frmMain and given a height of
    ''' 700. ncType is copied from the setting here, so the formatter choice, the check routines and
    ''' the spacing functions all follow the value read at load time. Type 1 and values outside the
    ''' lists leave myCal_2010.vMark as it was.
    ''' </summary>
    Private Sub frmPrg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If is_1024 Then
            Me.Left = frmMain.Width
            Me.Height = 700
        End If
        ncType = My.Settings.nctype

        Select Case ncType
            Case 8
                ' Each dialect gets the variable marker its formatter and checker expect:
                ' lowercase r for 8, "#" for 0, 2, 4, 5, 6 and 7, and R for 3.
                myCal_2010.vMark = "r"
                TextBox1.CharacterCasing = CharacterCasing.Normal
                CheckBox1.Checked = False
            Case 0, 2, 4, 5, 6, 7
                myCal_2010.vMark = "#"
            Case 3
                myCal_2010.vMark = "R"
        End Select

        ' The dialog runs from inside Load, before the window is first shown.
        If openF Then
            openFile() '从文件菜单打开文件
        End If
    End Sub

    '========================程序编辑功能======================
    '若想支持更多系统直接在此处理
    Public Function doSpace(ByRef fstr As String) As String
        '排版一般处理入口
        Dim tfstr As String
        ' Uppercases the text, collapses runs of spaces and trims each line. It then puts a space
        ' before every address letter that follows a digit or "]", so "G01X10.5Z-3" becomes "G01
        ' X10.5 Z-3". Types 2 and 4 also get a space after the first unspaced comparison word and
        ' get "=" spacing through hzCheck. Type 3 gets its own rules for comments, GOTO, labels
        ' and operators. fstr is ByRef and comes back uppercased and space-collapsed.
        fstr = fstr.ToUpper   '字符串中数值全部变为大写
        Dim isSpace As Boolean
        Dim strtmp As String = ""

        '=========去除首单词前的任意前导空格和去掉多余的空格=========
        For k As Short = 0 To fstr.Length - 1
            If fstr(k) <> " " Then
                strtmp = strtmp & fstr(k)
                isSpace = False
            Else
                If Not isSpace Then '若前面不带空格,则不会有两个空格相连的情况,则此空格是续字符串中单词间唯一的空格
                    strtmp = strtmp & fstr(k)
                End If
                isSpace = True     '若前面带空格说明前面至少有一个空格保留了下来
            End If
        Next

        fstr = strtmp
        '===========先将每行分割==============

        tfstr = ""
        Dim str2() As String = Split(fstr, vbCrLf)
        ' str2a has one slot per input line. Slots for empty lines stay Nothing, and Nothing joins
        ' as an empty string, so blank lines survive the rebuild.
        Dim str2a(UBound(str2)) As String
        Dim i As Short
        Dim ic As Short
        For i = 0 To UBound(str2)
            '将每行分割为字符串
            If str2(i) = "" Then
                Continue For
            End If
            ic = 0
            str2(i) = Trim(str2(i))
            ' Block-delete and comment lines are kept exactly as trimmed.
            If Strings.Left(str2(i), 1) = "/" Or Strings.Left(str2(i), 1) = "(" Or Strings.Left(str2(i), 1) = ";" Then
                str2a(i) = str2(i)
            Else
                Dim str2b() As String = Split(str2(i), " ")
                ' For type 3, two kinds of line skip the spacing pass and are kept as they stand:
                ' an N line with exactly one word after the number, and a line with no space at
                ' all.
                If ncType = 3 Then   'SMS
                    If str2(i)(0) = "N" Then '若程序行号小于10前有空格，去掉行尾空格
                        If UBound(str2b) = 1 Then '且行号N后有一个单词
                            str2a(i) = str2(i)
                            Continue For
                        End If
                    Else
                        If UBound(str2b) = 0 Then '自删除了行前导空格若行尾无空格，行不做处理(或是行尾无空格)
                            str2a(i) = str2(i)
                            Continue For
                        End If
                    End If
                End If
                ' The first two characters are copied as they are and the scan starts at position
                ' 3, so no space is ever put before position 1 or 2, and Mid(j - 1) always reads
                ' an existing character. Lines of one or two characters are copied whole.
                str2a(i) = Strings.Left(str2(i), 2)
                Dim ict As Short = str2(i).Length
                For j As Short = 3 To ict
                    ' For type 3, everything after the first ";" is copied character by character
                    ' without spacing, so comment text stays as written.
                    If ncType = 3 And InStr(str2(i), ";") > 0 Then '添加注释行
                        Dim ipos As Short = InStr(str2(i), ";")  '找到“;“位置
                        If j > ipos Then
                            str2a(i) = str2a(i) & Mid(str2(i), j, 1)
                            Continue For
                        End If
                    End If
                    ' Also for type 3, the characters after the G of the first GOTO and the
                    ' characters before the first ":" are copied unchanged. This keeps jump
                    ' targets and label names from being split.
                    If ncType = 3 Then
                        If InStr(str2(i), "GOTO") > 0 Then
                            If j > InStr(str2(i), "GOTO") Then
                                str2a(i) = str2a(i) & Mid(str2(i), j, 1)
                                Continue For
                            End If
                        End If
                        Dim ipos As Short = InStr(str2(i), ":") '以免误判绝对坐标点
                        If ipos > 0 Then
                            If j < ipos Then
                                str2a(i) = str2a(i) & Mid(str2(i), j, 1)
                                Continue For
                            End If
                        End If
                    End If
                    ' Address letters, as isAdress defines them, get a space only when the
                    ' character before them is a digit (codes 48 to 57) or "]". Letters inside
                    ' words such as SQRT or GOTO therefore stay together, while an X after 10.5 is
                    ' separated.
                    If isAdress(Mid(str2(i), j, 1)) Then
                        If Asc(Mid(str2(i), j - 1, 1)) >= 48 And Asc(Mid(str2(i), j - 1, 1)) <= 57 Or Mid(str2(i), j - 1, 1) = "]" Then
                            '若地址字符前一字符是数值或"]"字符
                            str2a(i) = str2a(i) & " " & Mid(str2(i), j, 1)
                        Else
                            str2a(i) = str2a(i) & Mid(str2(i), j, 1)
                        End If
                    Else
                        ' For type 3 a space goes before "==", and both characters are copied at
                        ' once. Advancing j keeps the second "=" from being looked at again.
                        If ncType = 3 And Mid(str2(i), j, 2) = "==" Then
                            str2a(i) = str2a(i) & " " & Mid(str2(i), j, 2)
                            j = j + 1
                        Else
                            str2a(i) = str2a(i) & Mid(str2(i), j, 1)
                        End If
                    End If
                Next
                'GSK928
                If ncType = 2 Or ncType = 4 Then  '为比较运算符后添加空格以和变量区分开(之前已经排除了字母X等)
                    ' The scan looks at two-letter windows of the already spaced line, starting at
                    ' position 3 and bounded by the unspaced length. At the first comparison word
                    ' not followed by a space it inserts one. For "IF[#1GT5]" the pass above gives
                    ' "IF[#1 GT5]", GT sits at j = 7, and the line becomes "IF[#1 GT 5]". Only one
                    ' word per line is fixed, because the loop exits at the first hit.
                    Dim txt As String = ""
                    For j As Short = 3 To ict - 1
                        Dim tb As String = Mid(str2a(i), j, 2)
                        Select Case tb
                            Case "LT", "GT", "GE", "EQ", "NE"
                                ' str2a(i)(j + 1) is zero-based, so it is the character right
                                ' after the two letters that start at 1-based position j.
                                If str2a(i)(j + 1) = " " Then
                                    '越过不再检出音符避免误判比较符中B E L N G T Q
                                    Continue For
                                Else
                                    ic = j
                                    Exit For
                                End If
                            Case "LE"
                                ' LE is ignored on lines containing WHILE, because the last two
                                ' letters of WHILE would otherwise match.
                                If InStr(str2a(i), "WHILE") = 0 Then
                                    '特殊判断
                                    If str2a(i)(j + 1) = " " Then
                                        Continue For
                                    Else
                                        ic = j
                                        Exit For
                                    End If
                                End If
                            Case Else
                                ic = 0
                        End Select
                    Next j
                    ' ic is 1-based, so Left(ic + 1) ends on the second letter of the word and
                    ' Substring(ic + 1) is everything after it.
                    If ic > 0 Then
                        txt = Strings.Left(str2a(i), ic + 1) & " " & str2a(i).Substring(ic + 1)
                        str2a(i) = txt
                    End If
                    ' Only lines that contain "=" go through hzCheck for spacing around "=" and
                    ' before "[".
                    If InStr(str2a(i), "=") > 0 Then
                        str2a(i) = hzCheck(str2a(i))
                    End If
                End If

                If ncType = 3 Then  'SMS
                    Dim txt As String = ""
                    ' For type 3, ==, >=, <= and <> get a space after them when none follows and
                    ' the character before them is not "I". str2a(i)(j - 2) is that preceding
                    ' character in zero-based terms. As above, only the first match is changed.
                    For j As Short = 3 To ict - 1
                        Dim tb As String = Mid(str2a(i), j, 2)
                        Select Case tb
                            Case "==", ">=", "<=", "<>"
                                If str2a(i)(j + 1) <> " " And str2a(i)(j - 2) <> "I" Then
                                    ic = j
                                    Exit For
                                End If
                            Case Else
                                ic = 0
                        End Select
                    Next j
                    If ic > 0 Then
                        txt = Strings.Left(str2a(i), ic + 1) & " " & str2a(i).Substring(ic + 1)
                        str2a(i) = txt
                    End If
                    Dim ic1 As Short
                    ' The first single "<" and the first ">" that are not followed by "=" or a
                    ' space get a space after them. isAdress counts "<" as an address for type 3,
                    ' so "R1<5" becomes "R1 <5" in the letter pass and "R1 < 5" here.
                    ic1 = InStr(str2a(i), "<")
                    If ic1 > 0 And Mid(str2a(i), ic1 + 1, 1) <> "=" And Mid(str2a(i), ic1 + 1, 1) <> " " Then
                        txt = Strings.Left(str2a(i), ic1) & " " & str2a(i).Substring(ic1)
                        str2a(i) = txt
                    End If

                    ic1 = InStr(str2a(i), ">")
                    If ic1 > 0 And Mid(str2a(i), ic1 + 1, 1) <> "=" And Mid(str2a(i), ic1 + 1, 1) <> " " Then
                        txt = Strings.Left(str2a(i), ic1) & " " & str2a(i).Substring(ic1)
                        str2a(i) = txt
                    End If
                End If

            End If

        Next

        '========整合字符数组========

        tfstr = ""
        ' The lines are joined back with CrLf in their original order, with no trailing line end
        ' added.
        For i = 0 To UBound(str2a)
            If i = 0 Then
                tfstr = str2a(i)
            Else
                tfstr = tfstr & vbCrLf & str2a(i)
            End If
        Next
        doSpace = tfstr

    End Function

    ''' <summary>
    ''' First formatting pass, which leaves case as typed. It collapses spaces, trims lines and
    ''' spaces address letters after digits or "]" as doSpace does, with no dialect rules. Type 8
    ''' then goes to dospace_8 and keeps its lowercase. Every other type goes through doSpace, which
    ''' uppercases the text and repeats these steps before its own rules. isAdress accepts only
    ''' capitals, so lowercase words are never split in this pass. fstr is ByRef and comes back
    ''' space-collapsed.
    ''' </summary>
    Public Function doSpace_2010(ByRef fstr As String) As String
        '排版一般处理入口
        Dim tfstr As String
        Dim isSpace As Boolean
        Dim strtmp As String = ""

        '=========去除首单词前的任意前导空格和去掉多余的空格=========
        For k As Short = 0 To fstr.Length - 1
            If fstr(k) <> " " Then
                strtmp = strtmp & fstr(k)
                isSpace = False
            Else
                If Not isSpace Then '若前面不带空格,则不会有两个空格相连的情况,则此空格是续字符串中单词间唯一的空格
                    strtmp = strtmp & fstr(k)
                End If
                isSpace = True     '若前面带空格说明前面至少有一个空格保留了下来
            End If
        Next

        fstr = strtmp
        '===========先将每行分割==============

        tfstr = ""
        Dim str2() As String = Split(fstr, vbCrLf)
        Dim str2a(UBound(str2)) As String
        Dim i As Short
        Dim irow As Short
        For i = 0 To UBound(str2)
            '将每行分割为字符串
            If str2(i) = "" Then
                Continue For
            End If
            irow = 0
            str2(i) = Trim(str2(i))
            If Strings.Left(str2(i), 1) = "/" Or Strings.Left(str2(i), 1) = "(" Or Strings.Left(str2(i), 1) = ";" Then
                str2a(i) = str2(i)
            Else
                Dim str2b() As String = Split(str2(i), " ")

                str2a(i) = Strings.Left(str2(i), 2)
                Dim ict As Short = str2(i).Length
                For j As Short = 3 To ict
                    If isAdress(Mid(str2(i), j, 1)) Then
                        If Asc(Mid(str2(i), j - 1, 1)) >= 48 And Asc(Mid(str2(i), j - 1, 1)) <= 57 Or Mid(str2(i), j - 1, 1) = "]" Then
                            '若地址字符前一字符是数值或"]"字符
                            str2a(i) = str2a(i) & " " & Mid(str2(i), j, 1)
                        Else
                            str2a(i) = str2a(i) & Mid(str2(i), j, 1)
                        End If
                    Else
                        str2a(i) = str2a(i) & Mid(str2(i), j, 1)
                    End If
                Next

            End If

        Next

        '========整合字符数组========

        tfstr = ""
        For i = 0 To UBound(str2a)
            If i = 0 Then
                tfstr = str2a(i)
            Else
                tfstr = tfstr & vbCrLf & str2a(i)
            End If
        Next

        ' For type 8 the window is also set to Normal casing with CheckBox1 cleared, so later
        ' typing is not forced to capitals.
        Select Case ncType
            Case 8
                TextBox1.CharacterCasing = CharacterCasing.Normal
                CheckBox1.Checked = False
                tfstr = dospace_8(tfstr)

            Case Else
                tfstr = doSpace(tfstr)
        End Select

        doSpace_2010 = tfstr

    End Function
    ''' <summary>
    ''' Type 8 keyword pass. IF, THEN and ELSE become lowercase, and R becomes r on lines with
    ''' "then" or "=" and after X, Z, U or W everywhere. Each if, then and else then gets a space on
    ''' both sides. With doSpace_2010 in front, "IFR1&gt;5THENR2=1" first becomes "IFR1&gt;5
    ''' THENR2=1" and ends here as "if r1&gt;5 then r2=1".
    ''' </summary>
    Private Function dospace_8(ByVal prgTxt As String) As String

        Dim i As Short
        Dim strChk() As String = New String(2) {"if", "then", "else"}

        For i = 0 To UBound(strChk)
            ' Replace compares case-sensitively by default and works on substrings, so the
            ' capitals are lowered wherever they occur, including inside longer words.
            prgTxt = Replace(prgTxt, UCase(strChk(i)), strChk(i))
        Next

        Dim str2() As String = Split(prgTxt, vbCrLf)
        Dim str2a(UBound(str2)) As String
        Dim j, k, ipos As Short

        For j = 0 To UBound(str2)
            ' On lines with "then" or "=", every capital R is lowered, matching the "r" and "-r"
            ' values that Check_8 accepts. On other lines only an R directly after X, Z, U or W
            ' changes.
            If InStr(str2(j), "then") > 0 Or InStr(str2(j), "=") > 0 Then
                str2(j) = Replace(str2(j), "R", "r")
            End If
            str2(j) = Replace(str2(j), "XR", "Xr")
            str2(j) = Replace(str2(j), "ZR", "Zr")
            str2(j) = Replace(str2(j), "UR", "Ur")
            str2(j) = Replace(str2(j), "WR", "Wr")
        Next

        For j = 0 To UBound(str2)
            For i = 0 To UBound(strChk)
                ' Only the first occurrence of each keyword is tested, and Replace then applies
                ' the same change to every occurrence on that line. A keyword at the start of a
                ' line gets no leading space.
                ipos = InStr(str2(j), strChk(i))
                If ipos > 0 Then
                    If ipos > 1 Then
                        If Mid(str2(j), ipos - 1, 1) <> " " Then
                            str2(j) = Replace(str2(j), strChk(i), " " & strChk(i))
                        End If
                    End If
                    ' The keyword is found again, as a space may have been put before it.
                    If Mid(str2(j), InStr(str2(j), strChk(i)) + Len(strChk(i)), 1) <> " " Then
                        ' A keyword that ends the line makes Mid return an empty string, which is
                        ' not " ", so it gains a trailing space too.
                        str2(j) = Replace(str2(j), strChk(i), strChk(i) & " ")
                    End If
                End If
            Next i
        Next j

        ' The lines are rejoined with CrLf in order.
        Dim txt1 As String = ""
        For j = 0 To UBound(str2)
            If j = 0 Then
                txt1 = str2(j)
            Else
                txt1 = txt1 & vbCrLf & str2(j)
            End If
        Next

        dospace_8 = txt1

    End Function

#Region "checkPrg"
    '检查仅由GSK980命令组成的程序
    Public Sub GskCheck(ByRef fstr As String)
        '============切割行==========
        Dim irow, jcol, jpos As Short
        ' Checks each line of fstr token by token against the G codes and address letters this
        ' check accepts, with extra skips for type 2. A G without a number, an unknown G number,
        ' or an address letter with an unusable value shows a message, sets checkErr and stops
        ' checking that line. Unsupported but known codes only warn. fstr is ByRef but is only
        ' read.
        Dim cmdName As String
        Dim token() As String
        Dim ln() As String = Split(fstr, vbCrLf)
        For irow = 0 To UBound(ln)
            If ln(irow) = "" Then    '空行则检查下一行
                Continue For
            End If

            '========等于号R寄存器行========
            If Strings.Left(ln(irow), 1) = "/" Or Strings.Left(ln(irow), 1) = "O" Then   '"O"->大小字母判断问题（仅限于当前刀架）
                ' Lines starting with "/" or "O" skip all checks. So does every line containing
                ' "%", because the If branch just below is empty and only its Else part checks
                ' tokens.
                Continue For
            End If
            '=========变量位置=========
            If InStr(ln(irow), "%") > 0 Then '包括了功能判断命令行
            Else
                '若不是变量行则作GSK980准备字检查
                If ncType = 2 Then  'GSK928指令判断
                    '注意必须放在"/"判断之后
                    If Strings.Left(ln(irow), 1) = ";" Or Strings.Left(ln(irow), 1) = "(" Then
                        Continue For
                    End If

                    ' These are substring tests, so for type 2 a line is left unchecked wherever
                    ' IF, WHILE, ENDW or SQRT appear in it, and likewise when it has both "#" and
                    ' "=".
                    If InStr(ln(irow), "IF") > 0 OrElse InStr(ln(irow), "WHILE") > 0 OrElse InStr(ln(irow), "ENDW") > 0 OrElse InStr(ln(irow), "SQRT") > 0 Then
                        Continue For
                    End If
                    If InStr(ln(irow), "#") > 0 And InStr(ln(irow), "=") > 0 Then
                        Continue For
                    End If
                End If

                '====分割命令行指令=====
                token = Split(ln(irow), " ")
                ' Tokens come from a split on single spaces, as the formatters leave the text. An
                ' empty token, e.g. from a trailing space, starts with "" and falls through to the
                ' message after the Select.
                For jcol = 0 To UBound(token)  '行内字符检查
                    Select Case Strings.Left(token(jcol), 1)  '检查第一个字符
                        ' Continue For here moves on to the next token of the same line, not to
                        ' the next line.
                        Case ";"
                            '(第一字符是；则检查下一行
                            Continue For
                        Case "G"
                            '===========检查第一字符是否是G字符打头=============
                            If Not (IsNumeric(token(jcol).Substring(1))) Then  '检查G命令字母后不为数值
                                MsgBox("错误：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处：" & token(jcol))
                                checkErr = True
                                Exit For
                            Else  '若是数值型
                                cmdName = token(jcol).Substring(1)
                                ' Accepted numbers continue with the next token. Both the
                                ' one-digit and the zero-padded forms are listed, e.g. "1" and
                                ' "01". "001" is numeric but matches nothing, so it ends up as an
                                ' invalid G code.
                                If cmdName = "0" Then
                                    Continue For
                                ElseIf cmdName = "00" Then
                                    Continue For
                                ElseIf cmdName = "1" Then
                                    Continue For
                                ElseIf cmdName = "01" Then
                                    Continue For
                                ElseIf cmdName = "2" Then
                                    Continue For
                                ElseIf cmdName = "02" Then
                                    Continue For
                                ElseIf cmdName = "3" Then
                                    Continue For
                                ElseIf cmdName = "03" Then
                                    Continue For
                                ElseIf cmdName = "4" Then
                                    Continue For
                                ElseIf cmdName = "04" Then
                                    Continue For
                                ElseIf cmdName = "32" Then
                                    Continue For
                                ElseIf cmdName = "33" Then
                                    Continue For
                                ElseIf cmdName = "4" Then
                                    Continue For
                                ElseIf cmdName = "04" Then
                                    Continue For
                                ElseIf cmdName = "50" Then   '功能变量计算
                                    Continue For
                                ElseIf cmdName = "65" Then
                                    Continue For
                                ElseIf cmdName = "40" Then
                                    Continue For
                                ElseIf cmdName = "41" Then
                                    Continue For
                                ElseIf cmdName = "42" Then
                                    Continue For
                                ElseIf cmdName = "70" Then
                                    Continue For
                                ElseIf cmdName = "71" Then
                                    Continue For
                                ElseIf cmdName = "72" Then
                                    Continue For
                                ElseIf cmdName = "73" Then
                                    Continue For
                                ElseIf cmdName = "75" Then
                                    Continue For
                                ElseIf cmdName = "76" Then
                                    Continue For
                                ElseIf cmdName = "90" Then
                                    Continue For
                                ElseIf cmdName = "92" Then
                                    Continue For
                                ElseIf cmdName = "94" Then
                                    Continue For
                                ElseIf cmdName = "96" Then
                                    Continue For
                                ElseIf cmdName = "97" Then
                                    Continue For
                                ElseIf cmdName = "98" Then
                                    Continue For
                                ElseIf cmdName = "99" Then
                                    Continue For
                                ElseIf cmdName = "80" Or cmdName = "81" Or cmdName = "82" Or cmdName = "95" Then        '标记不支持字符串：G80 G81 G82 G95等
                                    If ncType = 2 Then
                                        Continue For   'GSK980不支持，GSK928支持
                                    End If
                                    '三列不处理G--指令(未检出指令乱码错误)
                                ElseIf cmdName = "22" Or cmdName = "80" Or cmdName = "51" Or cmdName = "91" Or cmdName = "93" Or cmdName = "26" _
                                Or cmdName = "27" Or cmdName = "28" Or cmdName = "29" Or cmdName = "34" Or cmdName = "74" Then
                                    ' These codes warn and move on. checkErr stays as it was, so
                                    ' they do not block a save.
                                    MsgBox("本模拟系统目前不支持:G" & token(jcol).Substring(1) & "，程序可以运行，该指令将被忽略")
                                    Continue For
                                ElseIf cmdName = "54" Or cmdName = "55" Or cmdName = "56" Or cmdName = "57" Or cmdName = "58" Or cmdName = "59" Or cmdName = "37" Then
                                    '局部变量完全被调用程序用R寄存器模仿取代了，所以此命令视为空指令。
                                    If ncType = 2 Then    'GSK928TE中虽然有些命令不支持，但可以通过提示被忽略，故GSK928TE不显示错误。
                                        ' G54 to G59 and G37 warn and pass for type 2. For other
                                        ' types they fall through to the message after the Select,
                                        ' again without checkErr.
                                        MsgBox("本模拟系统目前不支持:G" & token(jcol).Substring(1) & "，程序可以运行，该指令将被忽略")
                                        Continue For
                                    End If
                                Else
                                    ' Any other number is an invalid G code. It sets checkErr,
                                    ' which cancels the save for the types listed in
                                    ' Button2_Click.
                                    MsgBox("无效G指令：G" & token(jcol).Substring(1) & "，位于：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处：")
                                    checkErr = True
                                    Exit For
                                End If
                            End If

                        ' For these letters a numeric value passes, and so does a variable value
                        ' starting "#" or "-#", e.g. "X#1" or "Z-#2". Type 2 also accepts a
                        ' bracketed value starting "[#" or "[-#".
                        Case "X", "Z", "U", "W", "R", "M", "N", "S", "T", "D", "H", "I", "J", "K", "L", "Q", "P", "E", "F", "I", "%", "C", "A" '指令右可以跟"#"或"-#"
                            If Not (IsNumeric(token(jcol).Substring(1))) Then
                                If (Mid(token(jcol), 2, 1) = "#") Or (Mid(token(jcol), 2, 2) = "-#") Then
                                    Continue For
                                    '非数值型是否"#"或"-#"，继续检查
                                    '延伸检查变量功能
                                ElseIf ncType = 2 And (Mid(token(jcol), 2, 2) = "[#" Or Mid(token(jcol), 2, 3) = "[-#") Then
                                    Continue For
                                Else
                                    ' Any other value, such as "X1.2.3", is unknown and sets
                                    ' checkErr.
                                    MsgBox("未知代码：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处:" & token(jcol))
                                    checkErr = True
                                    Exit For
                                End If
                            Else
                                '若为数值型
                                Continue For
                            End If

                        Case Else
                            '检查第一字符是其它情况;=,+，-，//,./, /  /以及OXX%X(例如没有定义等。
                            '==============================
                            If ncType = 2 Then
                                ' For type 2, a token starting with any other address character
                                ' passes. For other types, and for other first characters, the
                                ' Select ends without Continue For and the message below runs.
                                If isAdress(Strings.Left(token(jcol), 1)) Then
                                    Continue For
                                End If
                            End If
                    End Select
                    ' Reached only by tokens that no branch continued past. The token is reported
                    ' but checkErr is not set, so a save is not stopped.
                    MsgBox("未知代码：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处:" & token(jcol))
                Next

            End If
        Next
    End Sub

    '检查仅包含SMS 8系列代码的程序（mcfanuc8）
    Public Sub Check_8(ByRef fstr As String)
        '============切割行==========
        Dim irow, jcol As Short
        ' Type 8 counterpart of GskCheck. Variables are written with a lowercase r, so an address
        ' value passes when it is numeric or starts with "r" or "-r", e.g. "Xr1" or "Z-r2". Lines
        ' starting "/" or ";" are skipped, and so is every line containing "%", "IF " or "=",
        ' which leaves only plain code lines for the token check. Errors show a message, set
        ' checkErr and end that line's check.
        Dim cmdName As String
        Dim token() As String
        Dim ln() As String = Split(fstr, vbCrLf)
        For irow = 0 To UBound(ln)
            If ln(irow) = "" Then    '空行则检查下一行
                Continue For
            End If

            '========等于号R寄存器行========
            If Strings.Left(ln(irow), 1) = "/" Or Strings.Left(ln(irow), 1) = ";" Then
                Continue For
            End If

            '=========变量位置=========
            If InStr(ln(irow), "%") <= 0 Then '包括了功能判断命令行，不包括GSK928TE提供的变量“%=1”格式
                If InStr(ln(irow), "IF ") <= 0 Then
                    If InStr(ln(irow), "=") > 0 Then 'SMS
                        Continue For
                    End If
                    '若不是变量行则作GSK980准备字检查
                    '====分割命令行指令=====
                    token = Split(ln(irow), " ")
                    For jcol = 0 To UBound(token)  '行内字符检查

                        Select Case Strings.Left(token(jcol), 1)  '检查第一个字符
                            ' Exit For drops the rest of the line here, whereas in GskCheck a ";"
                            ' token only skips itself.
                            Case ";"
                                '(第一字符是；则检查下一行
                                Exit For
                            Case "G" 'G--指令检查
                                '==========================
                                If Not (IsNumeric(token(jcol).Substring(1))) Then  '检查G命令字母后不为数值
                                    MsgBox("错误：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处：" & token(jcol))
                                    checkErr = True
                                    Exit For
                                Else  '若是数值型
                                    cmdName = token(jcol).Substring(1)
                                    ' Compared with GskCheck, G50 and G80 only warn here, while
                                    ' G51, G81, G82, G95 and G54 to G59 count as invalid and set
                                    ' checkErr.
                                    If cmdName = "0" Then
                                        Continue For
                                    ElseIf cmdName = "00" Then
                                        Continue For
                                    ElseIf cmdName = "1" Then
                                        Continue For
                                    ElseIf cmdName = "01" Then
                                        Continue For
                                    ElseIf cmdName = "2" Then
                                        Continue For
                                    ElseIf cmdName = "02" Then
                                        Continue For
                                    ElseIf cmdName = "3" Then
                                        Continue For
                                    ElseIf cmdName = "03" Then
                                        Continue For
                                    ElseIf cmdName = "4" Then
                                        Continue For
                                    ElseIf cmdName = "04" Then
                                        Continue For
                                    ElseIf cmdName = "32" Then
                                        Continue For
                                    ElseIf cmdName = "33" Then
                                        Continue For
                                    ElseIf cmdName = "4" Then
                                        Continue For
                                    ElseIf cmdName = "04" Then
                                        Continue For
                                    ElseIf cmdName = "65" Then
                                        Continue For
                                    ElseIf cmdName = "40" Then
                                        Continue For
                                    ElseIf cmdName = "41" Then
                                        Continue For
                                    ElseIf cmdName = "42" Then
                                        Continue For
                                    ElseIf cmdName = "70" Then
                                        Continue For
                                    ElseIf cmdName = "71" Then
                                        Continue For
                                    ElseIf cmdName = "72" Then
                                        Continue For
                                    ElseIf cmdName = "73" Then
                                        Continue For
                                    ElseIf cmdName = "75" Then
                                        Continue For
                                    ElseIf cmdName = "76" Then
                                        Continue For
                                    ElseIf cmdName = "90" Then
                                        Continue For
                                    ElseIf cmdName = "92" Then
                                        Continue For
                                    ElseIf cmdName = "94" Then
                                        Continue For
                                    ElseIf cmdName = "96" Then
                                        Continue For
                                    ElseIf cmdName = "97" Then
                                        Continue For
                                    ElseIf cmdName = "98" Then
                                        Continue For
                                    ElseIf cmdName = "99" Then
                                        Continue For
                                    ElseIf cmdName = "22" Or cmdName = "80" Or cmdName = "50" Or cmdName = "91" Or cmdName = "93" Or cmdName = "26" _
                                    Or cmdName = "27" Or cmdName = "28" Or cmdName = "29" Or cmdName = "34" Or cmdName = "74" Then
                                        ' Unsupported codes warn and are skipped without setting
                                        ' checkErr.
                                        MsgBox("本模拟系统目前不支持:G" & token(jcol).Substring(1) & "，程序可以运行，该指令将被忽略")
                                        '三列不处理G--指令(未检出指令乱码错误)
                                    Else
                                        MsgBox("无效G指令：G" & token(jcol).Substring(1) & "，位于：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处：")
                                        checkErr = True
                                        Exit For
                                    End If
                                End If
                            ' A "#" value such as "X#1" is not accepted here; only the r form
                            ' counts as a variable.
                            Case "X", "Z", "U", "W", "R", "M", "N", "S", "T", "D", "H", "I", "J", "K", "L", "Q", "P", "H", "E", "F", "I", "%", "C", "A" '点坐标指令
                                If Not (IsNumeric(token(jcol).Substring(1))) Then
                                    If Mid(token(jcol), 2, 1) = "r" Or Mid(token(jcol), 2, 2) = "-r" Then '若下一字符是"r"或"-r"
                                        Continue For
                                    Else
                                        MsgBox("未知代码：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处:" & token(jcol))
                                        checkErr = True
                                        Exit For
                                    End If
                                Else
                                    '若为数值型
                                    Continue For
                                End If
                            ' An unknown first character is reported but does not set checkErr.
                            Case Else
                                MsgBox("未知代码：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处:" & token(jcol))
                                MsgBox("未知代码：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处:" & token(jcol))
                                '检查第一字符是其它情况
                        End Select
                    Next
                End If

            End If
        Next

    End Sub

    '检查仅单纯F系列标准代码的程序（包括FANUC、HNC、SMS）
    Public Sub FncCheck(ByRef fstr As String)
        '============切割行==========
        Dim irow, jcol As Short
        ' Checks programs written with "#" variables. A line is token-checked only when it
        ' contains none of IF, WHILE, END or SQRT and is not a "#" assignment, and lines starting
        ' "/", "O" or "(" are skipped. G numbers, address values and first characters are judged
        ' much as in GskCheck. Errors set checkErr and end the line, while unsupported codes and
        ' unknown first characters only show a message.
        Dim cmdName As String
        Dim token() As String
        Dim ln() As String = Split(fstr, vbCrLf)
        For irow = 0 To UBound(ln)
            If ln(irow) = "" Then    '空行则检查下一行
                Continue For
            End If

            '========等于号R寄存器行========
            If Strings.Left(ln(irow), 1) = "/" Or Strings.Left(ln(irow), 1) = "O" Then   '"O"->大小字母判断问题（仅限于当前刀架）
                Continue For
            End If
            ' This second test repeats "/" and adds "(". A line has to pass both tests to be
            ' checked.
            If Strings.Left(ln(irow), 1) = "/" Or Strings.Left(ln(irow), 1) = "(" Then
                Continue For
            End If


            '=========变量位置=========
            If InStr(ln(irow), "IF") <= 0 AndAlso InStr(ln(irow), "WHILE") <= 0 AndAlso InStr(ln(irow), "END") <= 0 AndAlso InStr(ln(irow), "SQRT") <= 0 Then '包括了功能判断命令行
                ' The IF, WHILE, END and SQRT tests above work on substrings, so END also covers
                ' words such as ENDW. A line containing any of these letters anywhere is left
                ' unchecked, as is a line with both "#" and "=".
                If InStr(ln(irow), "#") > 0 And InStr(ln(irow), "=") > 0 Then  'SMS
                    Continue For
                End If


                '若不是变量行则作GSK980准备字检查
                '====分割命令行指令=====
                token = Split(ln(irow), " ")
                For jcol = 0 To UBound(token)  '行内字符检查

                    Select Case Strings.Left(token(jcol), 1)  '检查第一个字符
                        ' A token starting with "/" or "(" is passed over, and checking goes on
                        ' with the next token.
                        Case "/", "("
                            '(第一字符是/（)则检查下一行
                            Continue For
                        Case "G" 'G--指令检查
                            '==========================
                            If Not (IsNumeric(token(jcol).Substring(1))) Then  '检查G命令字母后不为数值
                                MsgBox("错误：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处：" & token(jcol))
                                checkErr = True
                                Exit For
                            Else  '若是数值型
                                cmdName = token(jcol).Substring(1)
                                ' The accepted list is GskCheck's without G33 and G50. Here G50
                                ' sits in the unsupported list together with G17 to G21, G52 to
                                ' G59, G66 and G67.
                                If cmdName = "0" Then
                                    Continue For
                                ElseIf cmdName = "00" Then
                                    Continue For
                                ElseIf cmdName = "1" Then
                                    Continue For
                                ElseIf cmdName = "01" Then
                                    Continue For
                                ElseIf cmdName = "2" Then
                                    Continue For
                                ElseIf cmdName = "02" Then
                                    Continue For
                                ElseIf cmdName = "3" Then
                                    Continue For
                                ElseIf cmdName = "03" Then
                                    Continue For
                                ElseIf cmdName = "4" Then
                                    Continue For
                                ElseIf cmdName = "04" Then
                                    Continue For
                                ElseIf cmdName = "32" Then
                                    Continue For
                                ElseIf cmdName = "4" Then
                                    Continue For
                                ElseIf cmdName = "04" Then
                                    Continue For
                                ElseIf cmdName = "65" Then
                                    Continue For
                                ElseIf cmdName = "40" Then
                                    Continue For
                                ElseIf cmdName = "41" Then
                                    Continue For
                                ElseIf cmdName = "42" Then
                                    Continue For
                                ElseIf cmdName = "70" Then
                                    Continue For
                                ElseIf cmdName = "71" Then
                                    Continue For
                                ElseIf cmdName = "72" Then
                                    Continue For
                                ElseIf cmdName = "73" Then
                                    Continue For
                                ElseIf cmdName = "75" Then
                                    Continue For
                                ElseIf cmdName = "76" Then
                                    Continue For
                                ElseIf cmdName = "90" Then
                                    Continue For
                                ElseIf cmdName = "92" Then
                                    Continue For
                                ElseIf cmdName = "94" Then
                                    Continue For
                                ElseIf cmdName = "96" Then
                                    Continue For
                                ElseIf cmdName = "97" Then
                                    Continue For
                                ElseIf cmdName = "98" Then
                                    Continue For
                                ElseIf cmdName = "99" Then
                                    Continue For
                                ElseIf cmdName = "17" Or cmdName = "18" Or cmdName = "19" Or cmdName = "20" Or cmdName = "21" Or cmdName = "27" Or cmdName = "28" _
                                     Or cmdName = "30" Or cmdName = "34" Or cmdName = "50" Or cmdName = "52" Or cmdName = "53" Or cmdName = "54" Or cmdName = "55" _
                                     Or cmdName = "56" Or cmdName = "57" Or cmdName = "58" Or cmdName = "59" Or cmdName = "66" Or cmdName = "67" Or cmdName = "74" Then
                                    ' Unsupported codes warn and are skipped; checkErr stays as it
                                    ' was.
                                    MsgBox("本模拟系统目前不支持:G" & token(jcol).Substring(1) & "，程序可以运行，该指令将被忽略")
                                    '三列不处理G--指令(未检出指令乱码错误)
                                Else
                                    MsgBox("无效G指令：G" & token(jcol).Substring(1) & "，位于：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处：")
                                    checkErr = True
                                    Exit For
                                End If
                            End If
                        ' Bracketed values starting "[#" or "[-#", e.g. "Z[#1+2]", pass here for
                        ' every type, not only for type 2 as in GskCheck.
                        Case "X", "Z", "U", "W", "R", "M", "N", "S", "T", "D", "H", "I", "J", "K", "L", "Q", "P", "E", "F", "I", "%", "C", "A" '点坐标指令
                            If Not (IsNumeric(token(jcol).Substring(1))) Then
                                If Mid(token(jcol), 2, 1) = "#" Or Mid(token(jcol), 2, 2) = "-#" Then
                                    Continue For
                                ElseIf Mid(token(jcol), 2, 2) = "[#" Or Mid(token(jcol), 2, 3) = "[-#" Then
                                    Continue For
                                Else
                                    MsgBox("未知代码：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处:" & token(jcol))
                                    checkErr = True
                                    Exit For
                                End If
                            Else
                                '若为数值型
                                Continue For
                            End If
                        Case Else
                            ' Other first characters are reported without setting checkErr.
                            MsgBox("未知代码：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处:" & token(jcol))
                            '检查第一字符是其它情况
                    End Select
                Next
            End If
        Next
    End Sub

    '===========检查仅包含SMS 系列代码的程序==========
    '包括0,100,200,300,


    Public Sub SmsCheck(ByRef fstr As String)
        '============切割行==========
        Dim irow, jcol, jpos As Short
        ' Type 3 check. Lines starting "/" or ";", and any line containing ";", are skipped. Arc
        ' lines must carry CR=, labels and GOTOB/GOTOF jumps are recognised by token count and
        ' position, and the remaining tokens are checked by prefix and first letter. Several
        ' errors end the whole check with Exit Sub, and some of them leave checkErr unset.
        Dim cmdName As String
        Dim token() As String
        Dim ln() As String = Split(fstr, vbCrLf)
        For irow = 0 To UBound(ln)
            If ln(irow) = "" Then    '空行则检查下一行
                Continue For
            End If
            '========等于号R寄存器行========
            If Strings.Left(ln(irow), 1) = "/" Or Strings.Left(ln(irow), 1) = ";" Then
                Continue For
            End If
            If InStr(ln(irow), ";") <= 0 Then '排除计算注释行

                '先检在有G2、G3指令处a.含有2、3字符行检查对应是否用要CRxx指定半径
                If InStr(ln(irow), "G2 ") > 0 Or InStr(ln(irow), "G3 ") > 0 Or InStr(ln(irow), "G02") > 0 Or InStr(ln(irow), "G03") > 0 Then
                    'SMS 包含“G2、G02、G3、G03必需后跟“CR=”指定圆半径指令
                    If InStr(ln(irow), "CR=") > 0 Then
                        ' An arc line with CR= is accepted as a whole, and its other tokens are
                        ' not checked. The tests look for "G2 " and "G3 " with a trailing space,
                        ' so G23, G25 and G26 do not count as arcs. A G2 or G3 at the very end of
                        ' a line is not matched.
                        Continue For
                    Else
                        ' checkErr is set and checking stops at this line. For type 3,
                        ' Button2_Click only clears the flag and does not cancel the save.
                        MsgBox(ln(irow) & "：本模拟软件车园弧应使用《CR=》来指定半径")
                        checkErr = True
                        Exit Sub
                    End If
                End If

                '========排除标志行，和注释行:系统变量全为数值型 ，注释行全部为数值（不要求后跟双斜杠由程序员编程决定)==========
                token = Split(ln(irow), " ")
                ' One token, or an N number plus one token, is taken as a label or single word and
                ' never token-checked, e.g. "M30" or "N10 LOOP:".
                If UBound(token) = 0 Or (UBound(token) = 1 And token(0)(0) = "N") Then
                    '标志行(行前不带空格)或注释行(行前带空格)
                    Continue For
                ElseIf UBound(token) = 1 Or (UBound(token) = 2 And token(0)(0) = "N") Then
                    '若有一个符号N和一个指令时
                    If token(UBound(token) - 1) = "GOTOB" Or token(UBound(token) - 1) = "GOTOF" Then
                        ' Two tokens, or an N number plus two, pass when the second-to-last one is
                        ' GOTOB or GOTOF, e.g. "GOTOF END1".
                        Continue For
                    End If
                End If

                '================
                If token(UBound(token) - 1) = "GOTOB" Or token(UBound(token) - 1) = "GOTOF" Then
                    If token(0)(0) = "N" Then   '行首有N标标记
                        If token(1) = "IF" Then '子程序号 N123 GOTOF

                            Continue For
                        ElseIf token(1) <> "IF" Then
                            MsgBox("错误：IF")
                            Exit Sub
                        End If
                    Else                            'IF语句只有一个IF的情况
                        If token(0) = "IF" Then   'IF... GOTOF...表达式
                            Continue For
                        Else
                            MsgBox("错误：IF")
                            Exit Sub
                        End If
                    End If
                End If

                ' token(1) always exists here, because single-token lines were skipped above. A
                ' line still led by IF at this point has no jump in that place and ends the check,
                ' without checkErr.
                If (token(0) = "IF") Or (token(1) = "IF") Then
                    MsgBox("错误：IF后面没有GOTOB式GOTOF")
                    Exit Sub
                Else
                    ' A first or second token ending in ":" marks a label line, which is skipped.
                    If Strings.Right(token(0), 1) = ":" Or Strings.Right(token(1), 1) = ":" Then   'GSTOF 123 : 或 :用于N标记处
                        Continue For
                    End If

                    For jcol = 0 To UBound(token)  '行内字符检查
                        ' Tokens starting with RND=, CHF=, SPOS, SF= or LIMS pass without further
                        ' tests.
                        If Strings.Left(token(jcol), 4) = "RND=" Or Strings.Left(token(jcol), 4) = "CHF=" Then
                            Continue For
                        ElseIf Strings.Left(token(jcol), 4) = "SPOS" Or Strings.Left(token(jcol), 3) = "SF=" Then
                            Continue For
                        ElseIf Strings.Left(token(jcol), 4) = "LIMS" Then
                            Continue For
                        Else
                            Select Case Strings.Left(token(jcol), 1)
                                Case ";" '";注释"or";程序段号"
                                    Continue For
                                Case "G"
                                    '==========================
                                    If Not (IsNumeric(token(jcol).Substring(1))) Then  '检查G命令字母后不为数值
                                        MsgBox("错误：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处：" & token(jcol))
                                        checkErr = True
                                        Exit For
                                    Else  '若是数值型
                                        cmdName = token(jcol).Substring(1)
                                        ' The accepted numbers include three-digit ones such as
                                        ' 158, 450, 451, 500, 601 and 602. G5, G05, G22, G54 to
                                        ' G57, G74 and G75 only warn.
                                        If cmdName = "0" Then
                                            Continue For
                                        ElseIf cmdName = "00" Then
                                            Continue For
                                        ElseIf cmdName = "1" Then
                                            Continue For
                                        ElseIf cmdName = "01" Then
                                            Continue For
                                        ElseIf cmdName = "2" Then
                                            Continue For
                                        ElseIf cmdName = "02" Then
                                            Continue For
                                        ElseIf cmdName = "3" Then
                                            Continue For
                                        ElseIf cmdName = "03" Then
                                            Continue For
                                        ElseIf cmdName = "4" Then
                                            Continue For
                                        ElseIf cmdName = "04" Then
                                            Continue For
                                        ElseIf cmdName = "33" Then
                                            Continue For
                                        ElseIf cmdName = "4" Then
                                            Continue For
                                        ElseIf cmdName = "04" Then
                                            Continue For
                                        ElseIf cmdName = "158" Then
                                            Continue For
                                        ElseIf cmdName = "25" Then
                                            Continue For
                                        ElseIf cmdName = "26" Then
                                            Continue For
                                        ElseIf cmdName = "17" Then
                                            Continue For
                                        ElseIf cmdName = "18" Then
                                            Continue For
                                        ElseIf cmdName = "40" Then
                                            Continue For
                                        ElseIf cmdName = "41" Then
                                            Continue For
                                        ElseIf cmdName = "42" Then
                                            Continue For
                                        ElseIf cmdName = "60" Then
                                            Continue For
                                        ElseIf cmdName = "64" Then
                                            Continue For
                                        ElseIf cmdName = "9" Then
                                            Continue For
                                        ElseIf cmdName = "601" Then
                                            Continue For
                                        ElseIf cmdName = "602" Then
                                            Continue For
                                        ElseIf cmdName = "70" Then
                                            Continue For
                                        ElseIf cmdName = "71" Then
                                            Continue For
                                        ElseIf cmdName = "90" Then
                                            Continue For
                                        ElseIf cmdName = "91" Then
                                            Continue For
                                        ElseIf cmdName = "94" Then
                                            Continue For
                                        ElseIf cmdName = "95" Then
                                            Continue For
                                        ElseIf cmdName = "96" Then
                                            Continue For
                                        ElseIf cmdName = "97" Then
                                            Continue For
                                        ElseIf cmdName = "450" Then
                                            Continue For
                                        ElseIf cmdName = "451" Then
                                            Continue For
                                        ElseIf cmdName = "23" Then
                                            Continue For
                                        ElseIf cmdName = "53" Then
                                            Continue For
                                        ElseIf cmdName = "500" Then  'G50S1600
                                            Continue For
                                            '三列不处理G--指令(未检出指令乱码错误)
                                        ElseIf cmdName = "22" Or cmdName = "5" Or cmdName = "05" Or cmdName = "74" Or cmdName = "75" Or cmdName = "54" _
                                        Or cmdName = "55" Or cmdName = "56" Or cmdName = "57" Then
                                            ' After this warning no Continue For follows, so
                                            ' control leaves the Select and the token is also
                                            ' reported as unknown below. The same message, without
                                            ' checkErr, covers first letters that are not in any
                                            ' Case.
                                            MsgBox("本模拟系统目前不支持:G" & token(jcol).Substring(1) & "，程序可以运行，该指令将被忽略")
                                        Else
                                            MsgBox("无效G指令：G" & token(jcol).Substring(1) & "，位于：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处：")
                                            checkErr = True
                                            Exit For
                                        End If
                                    End If
                                ' These letters pass a numeric value, or an R parameter written
                                ' with "=", e.g. "X=R1" or "X=-R2". A "#" value such as "X#1" is
                                ' an error here.
                                Case "X", "Z", "M", "S", "T", "D", "K", "P", "F", "N" '点坐标指令
                                    If Not (IsNumeric(token(jcol).Substring(1))) Then
                                        '检查变量数组部分用法
                                        If Mid(token(jcol), 2, 2) = "=R" Or Mid(token(jcol), 2, 3) = "=-R" Then   '检查"=R"数组用法
                                            Continue For  '包含=R
                                        Else
                                            MsgBox("错误：" & token(jcol) & "，位于：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处：")
                                            checkErr = True
                                            Exit For
                                        End If
                                    Else
                                        '若为数值型
                                        Continue For
                                    End If
                                ' An R token needs "=" with a number between R and "=". "R12=5"
                                ' gives jpos 4 and Mid(token, 2, 2) = "12", which passes. "R=5"
                                ' leaves an empty string, which IsNumeric rejects, so it is an
                                ' error.
                                Case "R"
                                    jpos = InStr(token(jcol), "=")
                                    If jpos > 0 Then
                                        If IsNumeric(Mid(token(jcol), 2, jpos - 2)) Then
                                            Continue For
                                        Else
                                            MsgBox("错误：" & token(jcol) & "，位于：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处：")
                                            checkErr = True
                                            Exit For
                                        End If
                                    Else
                                        MsgBox("错误：" & token(jcol) & "，位于：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处：")
                                        checkErr = True
                                        Exit For
                                    End If
                            End Select
                            '运算符或其它情况
                            MsgBox("未知代码：第" & irow + 1 & "行，第" & jcol + 1 & "个字段处:" & token(jcol))
                        End If
                    Next
                End If
            End If
        Next
    End Sub


#End Region

    ''' <summary>
    ''' Puts spaces around each "=" and before "[" where they are missing, copying the first and
    ''' last characters unchanged. "#1=ABS[#2]" becomes "#1 = ABS [#2]". A "[" right after X, Z, U
    ''' or W stays attached, so "X[#1]" is kept. An empty input gives an empty result, and a
    ''' one-character input is returned as it is.
    ''' </summary>
    Public Function hzCheck(ByVal strtmp2a As String) As String
        '=======整个一行命令中，判断符号"="是否与左边变量或右边数值间都有一个空格，没有则加上（左右两边命令字符都加空格）
        Dim txt As String = ""
        For k As Short = 0 To Len(strtmp2a) - 1
            If k = 0 Or k = Len(strtmp2a) - 1 Then
                txt = txt & strtmp2a(k)
            Else
                If strtmp2a(k) = "=" And strtmp2a(k - 1) <> " " And strtmp2a(k + 1) <> " " Then
                    txt = txt & " = "
                ElseIf strtmp2a(k) = "=" And strtmp2a(k - 1) = " " And strtmp2a(k + 1) <> " " Then
                    txt = txt & "= "
                ElseIf strtmp2a(k) = "=" And strtmp2a(k - 1) <> " " And strtmp2a(k + 1) = " " Then
                    txt = txt & " ="
                ElseIf strtmp2a(k) = "[" And strtmp2a(k - 1) <> " " And strtmp2a(k - 1) <> "X" And strtmp2a(k - 1) <> "Z" And strtmp2a(k - 1) <> "U" _
                And strtmp2a(k - 1) <> "W" Then '检查管数坐标处可能没有变量空格
                    ' txt already holds the rebuilt text, so its last character shows whether a
                    ' space was just added. "#1=[#2]" gives "#1 = [#2]" with no double space,
                    ' because " = " already ends in one.
                    If txt(txt.Length - 1) <> " " Then
                        txt = txt & " " & strtmp2a(k)
                    Else
                        txt = txt & strtmp2a(k)
                    End If
                Else
                    txt = txt & strtmp2a(k)
                End If
            End If
        Next

        hzCheck = txt
    End Function
    '=====================================
    '判断字符所示的变量是否是运动系统指令字母
    Public Function isAdress(ByRef c As String) As Boolean
        ' Capital letters A to Z by character code, ";", and for type 3 also "<" and ">" count as
        ' address characters. Asc reads only the first character of c. Lowercase letters never
        ' count, which is why type 8's r variables are never split from a digit before them.
        If Asc(c) >= 65 And Asc(c) <= 90 Or c = ";" Or ((ncType = 3) And (c = ">" Or c = "<")) Then   '增加SMS中主轴角度表示符号("<"表示正负可以0·360也可-360,0)。
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Unloads the program after a run error: text, file name, split lines, line object, line index
    ''' and running flag go back to their empty state. TextBox1 is not cleared, so the old text
    ''' stays visible even though prgLines is empty.
    ''' </summary>
    Private Sub removeData()
        '删除已选择的程序，回到未选择程序状态
        Me.prgLines = ""
        Me.prgFileName = ""
        Me.prgLns = Nothing
        Me.ln = Nothing
        Me.runNumber = 0
        Me.isRunning = False
    End Sub

    ''' <summary>
    ''' When checked, typed text is forced to capitals. Type 8 clears this on load, on activation
    ''' and when doSpace_2010 formats its text.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        '大小写转换
        If CheckBox1.Checked = False Then
            TextBox1.CharacterCasing = CharacterCasing.Normal
        Else
            TextBox1.CharacterCasing = CharacterCasing.Upper
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the file from disk in the newly chosen encoding, replacing whatever TextBox1 holds,
    ''' including unsaved edits. The text is then locked and becomes prgLines. With no file name
    ''' nothing happens.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, _
    RadioButton2.CheckedChanged
        '实时转换utf-8和ansi格式
        If prgFileName = "" Then
            Return
        End If
        Dim prgTxt As String
        If RadioButton1.Checked = True Then
            prgTxt = My.Computer.FileSystem.ReadAllText(prgFileName, System.Text.Encoding.Default)
        Else

            prgTxt = My.Computer.FileSystem.ReadAllText(prgFileName, System.Text.Encoding.UTF8)
        End If
        Me.TextBox1.Text = ""
        Me.TextBox1.Text = prgTxt
        TextBox1.ReadOnly = True
        prgLines = TextBox1.Text
    End Sub
End Class
