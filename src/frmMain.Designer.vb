Imports Microsoft.VisualBasic.Compatibility
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
#Region "Windows Form 设计器生成的代码 "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
    Public WithEvents gnrl As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mf2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents m1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents m10 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents m11 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents m12 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents m13a As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents m13 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mend As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Option1 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents _Option1_3 As System.Windows.Forms.RadioButton
    Public WithEvents _Option1_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Option1_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Option1_0 As System.Windows.Forms.RadioButton
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents mf1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mf As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents m52 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents m5 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents m51 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents txtLnow As System.Windows.Forms.TextBox
    Public WithEvents txtDnow As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents 测量ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 右击显示光标点坐标ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 宏变量值ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents 刀轨文件导入ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UGNX刀轨文件ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.gnrl = New System.Windows.Forms.ToolStripMenuItem
        Me.mf2 = New System.Windows.Forms.ToolStripMenuItem
        Me.m1 = New System.Windows.Forms.ToolStripMenuItem
        Me.m10 = New System.Windows.Forms.ToolStripMenuItem
        Me.m11 = New System.Windows.Forms.ToolStripMenuItem
        Me.m12 = New System.Windows.Forms.ToolStripMenuItem
        Me.m13a = New System.Windows.Forms.ToolStripMenuItem
        Me.m13 = New System.Windows.Forms.ToolStripMenuItem
        Me.mend = New System.Windows.Forms.ToolStripMenuItem
        Me.Option1 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me._Option1_3 = New System.Windows.Forms.RadioButton
        Me._Option1_2 = New System.Windows.Forms.RadioButton
        Me._Option1_1 = New System.Windows.Forms.RadioButton
        Me._Option1_0 = New System.Windows.Forms.RadioButton
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.mf1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mf = New System.Windows.Forms.ToolStripMenuItem
        Me.刀轨文件导入ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UGNX刀轨文件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.m52 = New System.Windows.Forms.ToolStripMenuItem
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.测量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.右击显示光标点坐标ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.宏变量值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.m5 = New System.Windows.Forms.ToolStripMenuItem
        Me.m51 = New System.Windows.Forms.ToolStripMenuItem
        Me.Command3 = New System.Windows.Forms.Button
        Me.Command6 = New System.Windows.Forms.Button
        Me.txtLnow = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtDnow = New System.Windows.Forms.TextBox
        Me.Command4 = New System.Windows.Forms.Button
        Me.Command2 = New System.Windows.Forms.Button
        Me.Command1 = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label8 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblLine = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        CType(Me.Option1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gnrl
        '
        Me.gnrl.Name = "gnrl"
        Me.gnrl.Size = New System.Drawing.Size(178, 22)
        Me.gnrl.Text = "简单G指令程序演示"
        '
        'mf2
        '
        Me.mf2.Name = "mf2"
        Me.mf2.Size = New System.Drawing.Size(178, 22)
        Me.mf2.Text = "选择或编辑已有文件"
        '
        'm1
        '
        Me.m1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.m10, Me.m11, Me.m12, Me.m13a, Me.m13})
        Me.m1.Name = "m1"
        Me.m1.Size = New System.Drawing.Size(41, 20)
        Me.m1.Text = "设置"
        '
        'm10
        '
        Me.m10.Name = "m10"
        Me.m10.Size = New System.Drawing.Size(190, 22)
        Me.m10.Text = "用户登录"
        '
        'm11
        '
        Me.m11.Name = "m11"
        Me.m11.Size = New System.Drawing.Size(190, 22)
        Me.m11.Text = "设置毛坯及工件坐标系"
        '
        'm12
        '
        Me.m12.Name = "m12"
        Me.m12.Size = New System.Drawing.Size(190, 22)
        Me.m12.Text = "设置刀具"
        '
        'm13a
        '
        Me.m13a.Name = "m13a"
        Me.m13a.Size = New System.Drawing.Size(190, 22)
        Me.m13a.Text = "设置机床及数控系统"
        '
        'm13
        '
        Me.m13.Name = "m13"
        Me.m13.Size = New System.Drawing.Size(190, 22)
        Me.m13.Text = "清除图形"
        '
        'mend
        '
        Me.mend.Name = "mend"
        Me.mend.Size = New System.Drawing.Size(178, 22)
        Me.mend.Text = "退出"
        '
        '_Option1_3
        '
        Me._Option1_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._Option1_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._Option1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_3.Enabled = False
        Me._Option1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1.SetIndex(Me._Option1_3, CType(3, Short))
        Me._Option1_3.Location = New System.Drawing.Point(152, 444)
        Me._Option1_3.Name = "_Option1_3"
        Me._Option1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_3.Size = New System.Drawing.Size(48, 15)
        Me._Option1_3.TabIndex = 49
        Me._Option1_3.TabStop = True
        Me._Option1_3.Text = "自动"
        Me._Option1_3.UseVisualStyleBackColor = False
        '
        '_Option1_2
        '
        Me._Option1_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._Option1_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._Option1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_2.Enabled = False
        Me._Option1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1.SetIndex(Me._Option1_2, CType(2, Short))
        Me._Option1_2.Location = New System.Drawing.Point(152, 424)
        Me._Option1_2.Name = "_Option1_2"
        Me._Option1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_2.Size = New System.Drawing.Size(48, 15)
        Me._Option1_2.TabIndex = 48
        Me._Option1_2.TabStop = True
        Me._Option1_2.Text = "单段"
        Me._Option1_2.UseVisualStyleBackColor = False
        '
        '_Option1_1
        '
        Me._Option1_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._Option1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._Option1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_1.Enabled = False
        Me._Option1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1.SetIndex(Me._Option1_1, CType(1, Short))
        Me._Option1_1.Location = New System.Drawing.Point(104, 444)
        Me._Option1_1.Name = "_Option1_1"
        Me._Option1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_1.Size = New System.Drawing.Size(48, 15)
        Me._Option1_1.TabIndex = 47
        Me._Option1_1.TabStop = True
        Me._Option1_1.Text = "MDI"
        Me._Option1_1.UseVisualStyleBackColor = False
        '
        '_Option1_0
        '
        Me._Option1_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._Option1_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._Option1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_0.Enabled = False
        Me._Option1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1.SetIndex(Me._Option1_0, CType(0, Short))
        Me._Option1_0.Location = New System.Drawing.Point(104, 424)
        Me._Option1_0.Name = "_Option1_0"
        Me._Option1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_0.Size = New System.Drawing.Size(48, 15)
        Me._Option1_0.TabIndex = 46
        Me._Option1_0.TabStop = True
        Me._Option1_0.Text = "手动"
        Me.ToolTip1.SetToolTip(Me._Option1_0, "按光标键手动，改变方向时请按1~2下空格键")
        Me._Option1_0.UseVisualStyleBackColor = False
        '
        'mf1
        '
        Me.mf1.Name = "mf1"
        Me.mf1.Size = New System.Drawing.Size(178, 22)
        Me.mf1.Text = "创建新文件"
        '
        'mf
        '
        Me.mf.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mf1, Me.mf2, Me.gnrl, Me.刀轨文件导入ToolStripMenuItem, Me.mend})
        Me.mf.Name = "mf"
        Me.mf.Size = New System.Drawing.Size(41, 20)
        Me.mf.Text = "文件"
        '
        '刀轨文件导入ToolStripMenuItem
        '
        Me.刀轨文件导入ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UGNX刀轨文件ToolStripMenuItem})
        Me.刀轨文件导入ToolStripMenuItem.Name = "刀轨文件导入ToolStripMenuItem"
        Me.刀轨文件导入ToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.刀轨文件导入ToolStripMenuItem.Text = "刀轨文件导入"
        '
        'UGNX刀轨文件ToolStripMenuItem
        '
        Me.UGNX刀轨文件ToolStripMenuItem.Name = "UGNX刀轨文件ToolStripMenuItem"
        Me.UGNX刀轨文件ToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.UGNX刀轨文件ToolStripMenuItem.Text = "UG NX刀轨文件(.cls)"
        '
        'm52
        '
        Me.m52.Name = "m52"
        Me.m52.Size = New System.Drawing.Size(196, 22)
        Me.m52.Text = "关于SimuNcLathe及作者"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 22)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(775, 400)
        Me.PictureBox1.TabIndex = 52
        Me.PictureBox1.TabStop = False
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(712, 448)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(35, 12)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "当前Z"
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mf, Me.m1, Me.测量ToolStripMenuItem, Me.m5})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(775, 24)
        Me.MainMenu1.TabIndex = 51
        '
        '测量ToolStripMenuItem
        '
        Me.测量ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.右击显示光标点坐标ToolStripMenuItem, Me.宏变量值ToolStripMenuItem})
        Me.测量ToolStripMenuItem.Name = "测量ToolStripMenuItem"
        Me.测量ToolStripMenuItem.Size = New System.Drawing.Size(77, 20)
        Me.测量ToolStripMenuItem.Text = "测量与查看"
        '
        '右击显示光标点坐标ToolStripMenuItem
        '
        Me.右击显示光标点坐标ToolStripMenuItem.Name = "右击显示光标点坐标ToolStripMenuItem"
        Me.右击显示光标点坐标ToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.右击显示光标点坐标ToolStripMenuItem.Text = "右击显示光标点坐标"
        '
        '宏变量值ToolStripMenuItem
        '
        Me.宏变量值ToolStripMenuItem.Name = "宏变量值ToolStripMenuItem"
        Me.宏变量值ToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.宏变量值ToolStripMenuItem.Text = "宏变量值"
        '
        'm5
        '
        Me.m5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.m51, Me.m52})
        Me.m5.Name = "m5"
        Me.m5.Size = New System.Drawing.Size(41, 20)
        Me.m5.Text = "帮助"
        '
        'm51
        '
        Me.m51.Name = "m51"
        Me.m51.Size = New System.Drawing.Size(196, 22)
        Me.m51.Text = "软件的使用"
        '
        'Command3
        '
        Me.Command3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Command3.BackColor = System.Drawing.Color.Fuchsia
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Command3.ForeColor = System.Drawing.Color.Black
        Me.Command3.Location = New System.Drawing.Point(300, 432)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(40, 25)
        Me.Command3.TabIndex = 50
        Me.Command3.Text = "急停"
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Command6
        '
        Me.Command6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Command6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Location = New System.Drawing.Point(254, 432)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(38, 25)
        Me.Command6.TabIndex = 45
        Me.Command6.Text = "暂停"
        Me.Command6.UseVisualStyleBackColor = False
        '
        'txtLnow
        '
        Me.txtLnow.AcceptsReturn = True
        Me.txtLnow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLnow.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtLnow.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLnow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLnow.Location = New System.Drawing.Point(712, 427)
        Me.txtLnow.MaxLength = 0
        Me.txtLnow.Name = "txtLnow"
        Me.txtLnow.ReadOnly = True
        Me.txtLnow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLnow.Size = New System.Drawing.Size(49, 21)
        Me.txtLnow.TabIndex = 40
        '
        'txtDnow
        '
        Me.txtDnow.AcceptsReturn = True
        Me.txtDnow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDnow.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtDnow.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDnow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDnow.Location = New System.Drawing.Point(640, 427)
        Me.txtDnow.MaxLength = 0
        Me.txtDnow.Name = "txtDnow"
        Me.txtDnow.ReadOnly = True
        Me.txtDnow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDnow.Size = New System.Drawing.Size(49, 21)
        Me.txtDnow.TabIndex = 38
        '
        'Command4
        '
        Me.Command4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Command4.BackColor = System.Drawing.Color.LightGray
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.Enabled = False
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Location = New System.Drawing.Point(208, 432)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(38, 25)
        Me.Command4.TabIndex = 30
        Me.Command4.Text = "运行"
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Command2.BackColor = System.Drawing.Color.Lime
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(0, 424)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(49, 33)
        Me.Command2.TabIndex = 28
        Me.Command2.Text = "数控系统启动"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Command1.BackColor = System.Drawing.Color.LightGray
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Enabled = False
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(48, 424)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(49, 33)
        Me.Command1.TabIndex = 29
        Me.Command1.Text = "刀具回参考点"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 600000
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(640, 448)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(35, 12)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "当前X"
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(399, 426)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(186, 24)
        Me.TextBox1.TabIndex = 54
        Me.TextBox1.Text = "G00 X90 Z2"
        Me.TextBox1.Visible = False
        Me.TextBox1.WordWrap = False
        '
        'TextBox2
        '
        Me.TextBox2.AcceptsReturn = True
        Me.TextBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox2.Location = New System.Drawing.Point(413, 419)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(221, 45)
        Me.TextBox2.TabIndex = 55
        Me.TextBox2.Visible = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(339, 435)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 56
        Me.Label2.Text = "当前程序段→"
        Me.Label2.Visible = False
        '
        'lblLine
        '
        Me.lblLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLine.BackColor = System.Drawing.Color.White
        Me.lblLine.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLine.Location = New System.Drawing.Point(413, 433)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(221, 13)
        Me.lblLine.TabIndex = 57
        Me.lblLine.Text = "********************"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Red
        Me.Button1.Location = New System.Drawing.Point(225, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 22)
        Me.Button1.TabIndex = 58
        Me.Button1.Text = "复位"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(775, 460)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lblLine)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me._Option1_3)
        Me.Controls.Add(Me._Option1_2)
        Me.Controls.Add(Me._Option1_1)
        Me.Controls.Add(Me._Option1_0)
        Me.Controls.Add(Me.Command6)
        Me.Controls.Add(Me.txtLnow)
        Me.Controls.Add(Me.txtDnow)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Label8)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "SimuNcLatheV4.0  数控车床通用模拟系统                        Dorvera Norrevo 2011/6/15"
        CType(Me.Option1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
