''' <summary>
''' Main window of a lathe-turning simulator. It keeps the blank and finished-part sizes, the pixel
''' scale and the offsets in shared fields. It draws the workpiece into a bitmap shown in
''' PictureBox1 and passes keyboard jogging, single-line input and program runs to moveType and the
''' frmPrg forms. The buttons are meant to be used in order: Command2 starts the system and enables
''' the mode option buttons, an option button sets workType, Command1 sends the tool to the
''' reference point, and Command4 runs the chosen mode. Emergency stop, reset and pause only flip
''' shared flags (Esp, reset, m_Pause) that the running code reads. Closing always goes through ext,
''' which disposes the other forms, saves the settings and ends the process.
''' </summary>
Public Class frmMain
    Inherits System.Windows.Forms.Form

    '车床左端面中相对于小滑座底面距离表示offHD，单位为mm
    '车床左端面中相对于小滑座端面距离表示offL，单位为mm
    '车床左端面中相对于小滑座端面距离表示offL_0，跟夹紧的工件的右侧端面决定
    'bDn工件材料（毛坯）直径，输入数据时，输入的数为粗车前的最大直径
    'bLn工件材料（毛坯）长度
    'bDn_in工件成品直径，输入数据时，输入的数为车后的总直径（近似粗车后的最大直径）
    'bLn_in工件成品长度，（近似粗车后的最大长度）
    'per一个像素是多少mm 
    'D，L直径和长度值，用于画图程序段中，以下类似
    'Dnow,Lnow为当前刀具点的直径和长度值;
    'Xp,Yp为据保温瓶图目前已画的部分粗车后的最大直径和最大长度值，以下类似
    '定义刀具移动类型：mvType 0-手动，1直线插补，2，3圆弧插补; 
    Public clstool1 As New ClsTool
    ''' <summary>
    ''' Program editor and runner form. It stays Nothing until mf1 or mf2 creates it, which is why
    ''' Command1, Command3 and Command4 test it first; mf1 and mf2 close and replace it each time.
    ''' </summary>
    Public frmPrg1 As frmPrg
    ''' <summary>
    ''' Second program form. In mode 2, Command4 runs it after frmPrg1 whenever it is not Nothing.
    ''' </summary>
    Public frmPrg_sub As frmPrg
    Public subPrg_980_1 As subPrg_980
    Public Shared bDn As Single
    Public Shared bLn As Single
    Public Shared bDn_in As Single
    Public Shared bLn_in As Single
    ''' <summary>
    ''' drawWk multiplies millimetres by per to get pixels, and the mouse handler and Command1
    ''' divide pixel values by per, so per acts as pixels per millimetre and must be nonzero before
    ''' either of those runs.
    ''' </summary>
    Public Shared per As Single
    ''' <summary>
    ''' The centreline of the part is drawn at pixel row offHD * per. Diameters are read back from
    ''' pixels as (y / per - offHD) * 2.
    ''' </summary>
    Public Shared offHD As Single
    Public Shared offL As Single
    Public Shared offL_0 As Single
    Public Shared D As Single
    Public Shared hD As Single
    Public Shared L As Single
    Public Shared Dnow As Single
    Public Shared Lnow As Single
    Public Shared Xp As Single
    Public Shared Yp As Single
    Public Shared Xpnow As Single
    Public Shared Ypnow As Single
    '声明作画、定义画笔并创建画布
    Public Shared gr As Graphics
    Public Shared bm As Bitmap
    Public Shared gr1 As Graphics
    ''' <summary>
    ''' Taken from the last character of the checked option button's name. 0 is keyboard jogging, 1
    ''' runs the single line in TextBox1, and 2 and 3 run frmPrg1's program.
    ''' </summary>
    Public Shared workType As Short
    ''' <summary>
    ''' True between the two presses of Command2. While it is true, the Activated handler re-enables
    ''' Command4 for modes 1 to 3.
    ''' </summary>
    Public Shared Ready As Boolean
    ''' <summary>
    ''' Reference point, in diameter and length, computed by Command1 from the picture box size.
    ''' </summary>
    Public Shared Dref As Single
    Public Shared Lref As Single
    ''' <summary>
    ''' KeyDown moves the tool only when the same key arrives twice in a row. The first press of a
    ''' different key is just recorded here.
    ''' </summary>
    Private lastKeyCode As Short
    Private xx As Single 'xx 存取单位长度像素数

    ''' <summary>
    ''' Lets exactly one Command4 run past the use limit. Command4 clears it when it uses it.
    ''' </summary>
    Public Shared tmpIsReged As Boolean
    ''' <summary>
    ''' Compared with 600 in Command4. Command2 sets it to 601 when the log file is missing, which
    ''' forces the limit check.
    ''' </summary>
    Public Shared usedTimes As Long
    '软件已使用的总时间。
    Public Shared fstr As String = "Don't forget these years:"
    ''' <summary>
    ''' Opens Form2 only when one of Log, tmpLog or CLSLog.isReged is true; otherwise it shows the
    ''' login form. Command2 uses the same check.
    ''' </summary>
    Private Sub m11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m11.Click
        If Log Or tmpLog Or CLSLog.isReged Then
            Form2.Show()

        Else
            MsgBox("请在登录窗口登录！")
            frmlog.Show()
        End If
    End Sub

    ''' <summary>
    ''' Builds a new bitmap the size of PictureBox1 on every call, so any tool path drawn earlier
    ''' into bm is discarded. The blank starts at x = 0 and is centred on offHD. Example: offHD =
    ''' 50, bDn = 40, per = 2 gives a top of (50 - 20) * 2 = 60 px and a height of 80 px, so the
    ''' blank spans rows 60 to 140 around row 100.
    ''' </summary>
    Public Sub drawWk()
        Dim clr As Color
        Dim brh1 As SolidBrush
        Dim offDn, Dn, offDi, Di As Single

        With PictureBox1
            bm = New Bitmap(.ClientSize.Width, .ClientSize.Height)
            gr = Graphics.FromImage(bm)
            gr1 = PictureBox1.CreateGraphics
        End With

        ' If either the length or the diameter is zero, the new bitmap is never assigned, so
        ' PictureBox1 keeps showing its previous image.
        If bLn > 0 And bDn > 0 Then
            offDn = (offHD - 0.5 * bDn)
            Dn = bDn
            offDi = (offHD - 0.5 * bDn_in)
            Di = bDn_in
            gr.FillRectangle(Brushes.Black, 0, offDn * per, bLn * per, Dn * per)
            clr = Color.FromArgb(255, 192, 255, 255)
            brh1 = New SolidBrush(clr)
            ' The finished part is painted over the blank from its right end. It starts at bLn -
            ' bLn_in and has diameter bDn_in and length bLn_in.
            gr.FillRectangle(brh1, (bLn - bLn_in) * per, offDi * per, bLn_in * per - 1, Di * per)
            PictureBox1.Image = bm

        End If

    End Sub
    ''' <summary>
    ''' Rewrites TextBox2 only when it already begins with the six-character system prefix. Other
    ''' status text, such as the reference-point message from Command1, is kept.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' 程序激活时画出工件并显示文本信息

        If Strings.Left(TextBox2.Text, 6) = "当前数控系统" Then
            ' ncType 6, 7 and values above 8 all fall to Case Else. The option button handler
            ' contains the same table, so a change here must be made there too.
            Select Case ncType
                Case 0
                    TextBox2.Text = "当前数控系统：GSK980"
                Case 1
                    TextBox2.Text = "当前数控系统：GSK928"
                Case 2
                    TextBox2.Text = "当前数控系统：华中世纪星HNC"
                Case 3
                    TextBox2.Text = "当前数控系统：西门子801/802"
                Case 4
                    TextBox2.Text = "当前数控系统：FANUC-0i"
                Case 5
                    TextBox2.Text = "当前数控系统：FANUC-0TD"
                Case 6
                    TextBox2.Text = "当前数控系统：凯恩帝KND"
                Case 8
                    TextBox2.Text = "当前数控系统：GSK928TEa"
                Case Else
                    TextBox2.Text = "当前数控系统：ISO标准的" & "常规数控系统"
            End Select
        End If
        If Ready Then
            ' Mode 0 is left out because jogging uses the keyboard, not Command4.
            If workType = 1 Or workType = 2 Or workType = 3 Then Command4.Enabled = True
        End If
    End Sub

    Private Sub frmMain_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate

    End Sub

    Private Sub frmMain_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

    End Sub


    ''' <summary>
    ''' Any way of closing the window runs the full shutdown in ext.
    ''' </summary>
    Private Sub frmmain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ext()
    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim kc As Short

        kc = e.KeyCode

        ' Keys are acted on only in manual mode. The first press of a new key just records it and
        ' pumps 21 message loops; movement starts on the repeated KeyDown of that key.
        If workType = 0 Then
            If kc <> lastKeyCode Then
                lastKeyCode = kc
                Dim j As Short
                For j = 0 To 20
                    System.Windows.Forms.Application.DoEvents()
                Next

            Else
                ' Each key sets only one of Lnext and Dnext, leaving the other axis as moveType
                ' holds it. A step is 0.5 mm, or 2 mm with Shift. Example: Lnow = 100 and
                ' Shift+Left gives Lnext = 98. Up lowers the diameter and Down raises it.
                moveType.mvType = 0
                Select Case kc
                    Case Keys.Left '< "左" > key pressed:

                        If e.Shift Then
                            moveType.Lnext = moveType.Lnow - 2
                            moveType.main()
                        Else
                            moveType.Lnext = moveType.Lnow - 0.5
                            moveType.main()
                        End If
                    Case Keys.Right '< "右" > key pressed:

                        If e.Shift Then
                            moveType.Lnext = moveType.Lnow + 2
                            moveType.main()
                        Else
                            moveType.Lnext = moveType.Lnow + 0.5
                            moveType.main()
                        End If
                    Case Keys.Up '< "前" > key pressed:

                        If e.Shift Then
                            moveType.Dnext = moveType.Dnow - 2
                            moveType.main()
                        Else
                            moveType.Dnext = moveType.Dnow - 0.5
                            moveType.main()
                        End If
                    Case Keys.Down '< "后" > key pressed:

                        If e.Shift Then
                            moveType.Dnext = moveType.Dnow + 2
                            moveType.main()
                        Else
                            moveType.Dnext = moveType.Dnow + 0.5
                            moveType.main()
                        End If
                End Select

                lastKeyCode = kc
            End If
        End If

    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim r As Rectangle
        Dim clsLog1 As CLSLog
        r = My.Computer.Screen.WorkingArea
        ' A working area narrower than 800 pixels asks the application to exit. A width of 1024 or
        ' more sets is_1024 and a taller window.
        If r.Width < 800 Then
            MsgBox("屏幕分辨率至少应设置为800X600，也可设置为1024X768")
            Windows.Forms.Application.Exit()
        End If
        If r.Width >= 1024 Then
            is_1024 = True
            Me.Height = 700
        End If
        ' The NC system type comes from the user settings, which ext saves on shutdown.
        ncType = My.Settings.nctype
        clsLog1 = New CLSLog
        clsLog1.logFile()
        lblLine.Visible = False
        clsLog1 = Nothing

    End Sub

    ''' <summary>
    ''' On Error Resume Next lets shutdown continue past any Dispose, Close or field access that
    ''' raises an error, for example when frmPrg1 is still Nothing. End stops the process
    ''' immediately after the settings are saved.
    ''' </summary>
    Public Sub ext()
        On Error Resume Next
        Form2.Dispose()
        frmTool.Dispose()
        frmLathe.Dispose()
        frmPrg.Dispose()
        frmAbout.Dispose()
        FrmHelp.Dispose()
        frmlog.Dispose()
        frmVar.Dispose()

        Form2.Close()
        frmTool.Close()
        frmLathe.Close()
        frmPrg.Close()
        frmAbout.Close()
        FrmHelp.Close()
        frmlog.Close()
        frmVar.Close()

        clstool1 = Nothing
        frmPrg1.prgLines = Nothing
        frmPrg1.prgLns = Nothing
        hzV = Nothing
        ' End below skips the application's own save on shutdown, so the settings (the NC system
        ' chosen in frmLathe) are saved here.
        My.Settings.Save()
        Me.Dispose()
        Me.Close()
        End
        Application.Exit()
    End Sub

    Private Sub mend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mend.Click
        ext()
    End Sub

    Private Sub m12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m12.Click
        frmTool.Show()
    End Sub

    ''' <summary>
    ''' Toggles Ready. Stopping disables the mode options, Command1 and Command4. Starting needs a
    ''' blank size; if none is set, it opens Form2 when logged in, or shows the login form and
    ''' aborts.
    ''' </summary>
    Private Sub Command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click
        If Ready = True Then
            Ready = False

            _Option1_0.Enabled = False
            _Option1_1.Enabled = False
            _Option1_2.Enabled = False
            _Option1_3.Enabled = False
            Command2.Text = "数控系统启动"
            Command2.BackColor = Color.Lime
            Command1.Enabled = False
            Command1.BackColor = Color.LightGray
            Command4.Enabled = False
            Command4.BackColor = Color.LightGray
        Else
            ' Form2.Show does not wait for input, so the start goes on with the sizes still zero,
            ' and Command1 stays disabled until the next start.
            If bLn = 0 Or bDn = 0 Then
                If Log Or tmpLog Or CLSLog.isReged Then
                    Form2.Show()
                Else
                    MsgBox("请在登录窗口登录！")
                    frmlog.Show()
                    Exit Sub
                End If
            End If
            Ready = True
            _Option1_0.Enabled = True
            _Option1_1.Enabled = True
            _Option1_2.Enabled = True
            _Option1_3.Enabled = True
            Command2.Text = "数控系统关闭"
            Command2.BackColor = Color.Fuchsia

            Esp = False
            ' Only the program modes enable Command4 here. Modes 0 and 1 get it from the option
            ' button handler.
            If workType = 2 Or workType = 3 Then
                Command4.Enabled = True
                Command4.BackColor = Color.Lime
            End If
            If bLn > 0 Or bDn > 0 Then
                Command1.Enabled = True
                Command1.BackColor = Color.Lime

            End If
            txtDnow.BackColor = Color.White
            txtLnow.BackColor = Color.White
            ''软件使用次检查 
            Dim fn As String
            Dim mF As Integer = 0
            Dim C5theF As Integer = 37
            ' Each start increments the saved use counter and then the count at the end of the log
            ' file. The folder comes from UserLog.GetFolderPath with the two given arguments.
            My.Settings.usedTimes += 1
            My.Settings.Save()
            fn = UserLog.GetFolderPath(mF, C5theF) & "\simnc11.log"

            If Dir(fn) <> "" Then
                writeTimes(fn)
            Else
                MsgBox("找不到登录文件，程序运行可能不正常！")
                ' A missing log file pushes usedTimes above 600, so Command4 then requires
                ' registration or tmpIsReged.
                usedTimes = 601
            End If
        End If
    End Sub
     
    ''' <summary>
    ''' Sends the tool to a reference point at 90% of the picture box height and width. Example:
    ''' height 400, per 2, offHD 50 gives Dref = (180 - 50) * 2 = 260; width 600 and offL 20 give
    ''' Lref = 270 - 20 = 250. It also clears the stop and reset flags so later moves can run.
    ''' </summary>
    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click
        ' ---工具回到换刀点或归零点 ---

        Dref = (0.9 * PictureBox1.Size.Height / per - offHD) * 2
        Lref = 0.9 * PictureBox1.Size.Width / per - offL

        Esp = False
        reset = False
        EspMsg = False
        resetMsg = False

        ' If the tool is away from the origin, the move to the reference point is animated through
        ' moveType with a rapid move, using tool "01" when no tool is set. Otherwise the tool is
        ' simply drawn at the reference point.
        If moveType.Dnow <> 0 Or moveType.Lnow <> 0 Then
            moveType.Dnext = Dref
            moveType.Lnext = Lref
            If moveType.mT = "" Then moveType.mT = "01"
            moveType.mvType = 0
            moveType.main()
            GoTo part1
        End If
        clstool1.showTool("01", Dref, Lref)
        If Not highSpeed Then
            PictureBox1.Refresh()
        End If
' Both paths reach this label, so the current and next positions and the text boxes all end up
' equal to the reference point.
part1:
        txtDnow.Text = Dref
        txtLnow.Text = Lref
        moveType.Dnow = Dref
        moveType.Lnow = Lref
        moveType.Dnext = Dref
        moveType.Lnext = Lref

        dataErr = False

        If Not frmPrg1 Is Nothing Then
            frmPrg1.runNumber = 0
            TextBox2.Text = "已回参考点！"
            lblLine.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Without registration, once usedTimes passes 600, a run needs tmpIsReged, and each run uses
    ''' it up. The run then clears reset, Esp and the canned-cycle flags. If Form2.CheckBox1 is
    ''' checked, it redraws the blank and the tool before any mode except 1, but only while no
    ''' program is running.
    ''' </summary>
    Private Sub Command4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command4.Click
        If Not CLSLog.isReged Then
            If usedTimes > 600 Then
                If Not tmpIsReged Then
                    frmlog.Show()
                    Exit Sub
                Else
                    tmpIsReged = False
                End If
            End If
        End If
        reset = False
        Esp = False
        resetMark()
        If Form2.CheckBox1.Checked And Not workType = 1 Then
            If frmPrg1 Is Nothing Then
                drawWk()
                clstool1.showTool(moveType.mT, moveType.Dnow, moveType.Lnow)

            ElseIf frmPrg1.isRunning = False Then
                drawWk()
                clstool1.showTool(moveType.mT, moveType.Dnow, moveType.Lnow)
            End If
        End If

        ' Cleared so that the endPrg checks after runPrg reflect only this run.
        endPrg = False

        Select Case workType
            Case 0 ' 手动
            Case 1
                Command4.Enabled = False
                Command4.BackColor = Color.LightGray
                ' Late-bound Object, so Main is resolved at run time on whichever line class
                ' ncType selects. Command4 stays disabled while the line runs.
                Dim nS As Object
                Select Case ncType
                    Case 0, 4, 5

                        nS = New Line_GSK980New(TextBox1.Text)
                    Case 1

                        nS = New line_Gsk928New(TextBox1.Text)
                    Case 2
                        nS = New line_HncNew(TextBox1.Text)
                    Case 3
                        nS = New line_SmsNew(TextBox1.Text)
                    Case 8
                        nS = New Line_Gsk928TEaNew(TextBox1.Text)
                    Case Else
                        nS = New Line_GSK980New(TextBox1.Text)
                End Select
                nS.Main()
                nS = Nothing
                Command4.Enabled = True
                Command4.BackColor = Color.Lime
            Case 2
                If frmPrg1 Is Nothing Then
                    MsgBox("请先选择要运行的程序文件！")
                    Exit Sub
                Else
                    If frmPrg1.prgFileName = "" Then
                        MsgBox("请先选择要运行的程序文件！")
                        Exit Sub
                    End If
                End If
                ' The first press starts runPrg with Waiting set to True. A press during a run
                ' sets Waiting to False. The button stays disabled after runPrg unless the run set
                ' endPrg.
                If frmPrg1.isRunning = False Then
                    frmPrg1.Waiting = True
                    frmPrg1.runPrg()
                    If Not endPrg = True Then
                        Command4.Enabled = False
                        Command4.BackColor = Color.LightGray
                    End If
                Else
                    frmPrg1.Waiting = False
                    Command4.Enabled = True
                    Command4.BackColor = Color.Lime
                End If
                If Not frmPrg_sub Is Nothing Then  '用于华中或FANUC系统NC程序运行
                    If frmPrg_sub.isRunning = False Then
                        frmPrg_sub.Waiting = True
                        frmPrg_sub.runPrg()
                        If Not endPrg = True Then
                            Command4.Enabled = False
                            Command4.BackColor = Color.LightGray
                        End If
                    Else
                        frmPrg_sub.Waiting = False
                        Command4.Enabled = True
                        Command4.BackColor = Color.Lime
                    End If
                End If
            Case 3
                If frmPrg1 Is Nothing Then
                    MsgBox("请先选择要运行的程序文件！")
                    Exit Sub
                Else
                    If frmPrg1.prgFileName = "" Then
                        MsgBox("请先选择要运行的程序文件！")
                        Exit Sub
                    End If
                End If
                ' Mode 3 keeps the button disabled until runPrg returns.
                Command4.Enabled = False
                Command4.BackColor = Color.LightGray
                frmPrg1.runPrg()
                Command4.Enabled = True
                Command4.BackColor = Color.Lime
        End Select
    End Sub

    ''' <summary>
    ''' Only flips m_Pause and relabels the button. The running code reads the flag.
    ''' </summary>
    Private Sub Command6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command6.Click
        If m_Pause = False Then
            m_Pause = True
            sender.text = "继续"
            sender.backcolor = Color.Lime
        Else
            m_Pause = False

            sender.text = "暂停"
            sender.backcolor = Color.Pink

        End If
    End Sub

    ''' <summary>
    ''' Inverse of the drawing transform. Example: y = 160, per = 2, offHD = 50 gives X = (80 - 50)
    ''' * 2 = 60. Coordinates appear on every right click; the related menu item only changes the
    ''' cursor.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim cursorX, cursorZ As Single
            cursorX = e.Location.Y
            cursorZ = e.Location.X
            cursorX = (cursorX / per - offHD) * 2
            cursorZ = cursorZ / per - offL
            MsgBox("当前光标位置 Ｘ坐标：" & cursorX & " ； Ｚ坐标：" & cursorZ)
        End If
    End Sub

     
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove

    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint

    End Sub

    ''' <summary>
    ''' Shared by the four option buttons. CheckedChanged also fires on the button being unchecked,
    ''' so only the checked one acts. workType is the last character of its name (_Option1_2 gives
    ''' 2), so renaming these controls breaks the mode selection.
    ''' </summary>
    Private Sub _Option1_0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Option1_0.CheckedChanged, _Option1_1.CheckedChanged, _Option1_3.CheckedChanged, _Option1_2.CheckedChanged

        If sender.checked = True Then
            workType = Val(Strings.Right(sender.name.ToString, 1))
            If workType = 1 Then
                TextBox1.Visible = True
            Else
                TextBox1.Visible = False
            End If
            ' Program modes show the system name, the status box and the current-line label.
            If workType > 1 Then

                TextBox2.Visible = True
                Label2.Visible = True
                lblLine.Visible = True
                Select Case ncType
                    Case 0
                        TextBox2.Text = "当前数控系统：GSK980"
                    Case 1
                        TextBox2.Text = "当前数控系统：GSK928"
                    Case 2
                        TextBox2.Text = "当前数控系统：华中世纪星HNC"
                    Case 3
                        TextBox2.Text = "当前数控系统：西门子801/802"
                    Case 4
                        TextBox2.Text = "当前数控系统：FANUC-0i"
                    Case 5
                        TextBox2.Text = "当前数控系统：FANUC-0TD"
                    Case 6
                        TextBox2.Text = "当前数控系统：凯恩帝KND"
                    Case 8
                        TextBox2.Text = "当前数控系统：GSK928TEa"
                    Case Else
                        TextBox2.Text = "当前数控系统：ISO标准的" & "常规数控系统"
                End Select
            Else
                TextBox2.Visible = False
                Label2.Visible = False
                lblLine.Visible = False
            End If
            Command4.Enabled = True
            Command4.BackColor = Color.Lime
        End If

    End Sub

    
    ''' <summary>
    ''' Always replaces the program form with a new one that has openF False. Any previous form is
    ''' closed first.
    ''' </summary>
    Private Sub mf1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mf1.Click
        If frmPrg1 Is Nothing Then
            frmPrg1 = New frmPrg
            frmPrg1.openF = False
            frmPrg1.Show()
        Else
            frmPrg1.Close()
            frmPrg1 = New frmPrg
            frmPrg1.openF = False
            frmPrg1.Show()

        End If
    End Sub

    ''' <summary>
    ''' A first-time form gets openF True. A replacement instead calls openFile directly after Show.
    ''' For ncType 8 the editor keeps letter case and CheckBox1 is unchecked.
    ''' </summary>
    Private Sub mf2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mf2.Click
        If frmPrg1 Is Nothing Then
            frmPrg1 = New frmPrg
            If ncType = 8 Then
                frmPrg1.CheckBox1.Checked = False
                frmPrg1.TextBox1.CharacterCasing = CharacterCasing.Normal
            End If
            frmPrg1.openF = True
            frmPrg1.Show()

        Else
            frmPrg1.Close()
            frmPrg1 = New frmPrg
            If ncType = 8 Then
                frmPrg1.CheckBox1.Checked = False
                frmPrg1.TextBox1.CharacterCasing = CharacterCasing.Normal
            End If
            frmPrg1.Show()
            frmPrg1.openFile()
        End If

    End Sub

    Private Sub m13a_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m13a.Click
        frmLathe.Show()
    End Sub

    ''' <summary>
    ''' Pressing once sets Esp, reset and EspMsg. Releasing clears Esp and EspMsg but leaves reset,
    ''' which Command1 and Command4 clear. It also re-enables Command4 and closes the program form.
    ''' </summary>
    Private Sub Command3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command3.Click
        If Esp = False Then
            Esp = True

            Command3.Text = "恢复"
            Command3.BackColor = Color.Lime
            Command3.ForeColor = Color.Black

            reset = True
            EspMsg = True
        Else
            Esp = False
            EspMsg = False

            Command3.Text = "急停"
            Command3.BackColor = Color.Fuchsia
            Command3.ForeColor = Color.Black
            Command4.Enabled = True
            Command4.BackColor = Color.Lime
            If Not frmPrg1 Is Nothing Then
                frmPrg1.Close()
            End If
        End If

    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        Dim circleResult As Object = calC.calCircle(0, 110, 0, -55, 55, 3)
    End Sub

    Private Sub 测量ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 测量ToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Only toggles the check mark and switches the picture box cursor between cross and default.
    ''' </summary>
    Private Sub 右击显示光标点坐标ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 右击显示光标点坐标ToolStripMenuItem.Click
        If 右击显示光标点坐标ToolStripMenuItem.Checked = True Then
            右击显示光标点坐标ToolStripMenuItem.Checked = False
            PictureBox1.Cursor = Cursors.Default
        Else
            右击显示光标点坐标ToolStripMenuItem.Checked = True
            PictureBox1.Cursor = Cursors.Cross
        End If

    End Sub

    Private Sub gnrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gnrl.Click
        simperG.Show()
    End Sub

    Private Sub m52_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m52.Click
        frmAbout.Show()
    End Sub

    ''' <summary>
    ''' Whenever the timer fires while Log is false, the user is told the time is up and the
    ''' application shuts down through ext.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Not Log Then
            MsgBox("限时版使用时间已到")
            ext()
        End If
    End Sub

    Private Sub m10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m10.Click
        frmlog.Show()
    End Sub

    Private Sub m51_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m51.Click
        FrmHelp.Show()
    End Sub

    Private Sub MainMenu1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MainMenu1.ItemClicked

    End Sub

    Private Sub 宏变量值ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 宏变量值ToolStripMenuItem.Click
        frmVar.Show()

    End Sub

    Private Sub m13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m13.Click
        ' ---清除图形---
        PictureBox1.Image = Nothing

    End Sub

    ''' <summary>
    ''' Clears the canned-cycle and subprogram flags held by the line and cycle classes, so that a
    ''' new run or a reset does not resume a cycle. Both Command4 and Button1 call it.
    ''' </summary>
    Private Sub resetMark()
        Line_GSK980New.isG70 = False
        Line_GSK980New.G7X = 0
        ClsG71_980TDb.outG71 = False
        ClsG71.outG71 = False
        ClsG71.outG72 = False
        subprgSms = False
    End Sub


    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Unlike Command3, it sets Esp without relabelling Command3. It also clears the pause and
    ''' restores the pause button, so a paused run is not left waiting.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '复位
        reset = True
        Esp = True
        resetMsg = True
        dataErr = False

        Esp = True
        m_Pause = False
        Command6.Text = "暂停"
        Command6.BackColor = Color.Pink

        resetMark()
    End Sub


    Private Sub UGNX刀轨文件ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UGNX刀轨文件ToolStripMenuItem.Click
        frmUG.Show()
    End Sub

    ''' <summary>
    ''' Reads the first line, then keeps only the last line, which holds the count. Only if that
    ''' line is numeric is the file rewritten: the first line, fstr, the fixed lines and the count
    ''' plus one. With a one-line file, str3 stays Nothing, IsNumeric returns False, and nothing is
    ''' written.
    ''' </summary>
    Public Shared Sub writeTimes(ByVal fn As String)
        Dim tmpStr, str3 As String
        Dim tmpLong As Long
        Dim i As Short
        FileOpen(2, fn, OpenMode.Input)
        tmpStr = LineInput(2)
        i = 0
        Do While Not EOF(2)
            str3 = LineInput(2)
            i = i + 1
        Loop
        If IsNumeric(str3) Then
            tmpLong = Val(str3) + 1
            ' Str puts a space in front of positive numbers: a last line of " 12" becomes 13,
            ' written as " 13". IsNumeric and Val read it back on the next call.
            str3 = Str(tmpLong)
            FileClose(2)
            FileOpen(1, fn, OpenMode.Output)
            PrintLine(1, tmpStr)
            PrintLine(1, fstr)
            PrintLine(1, "**********1957*********************************")
            PrintLine(1, "**************1958*****************************")
            ' WriteLine, unlike PrintLine, writes this string enclosed in quotation marks.
            WriteLine(1, "******************1959*************************")
            PrintLine(1, "**********************1960*********************")
            PrintLine(1, "**************************1966-1976************")
            PrintLine(1, "***********************************1989********")
            PrintLine(1, str3)
            FileClose(1)
        End If
    End Sub
End Class
