<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLathe
    Inherits System.Windows.Forms.Form
#Region "Windows 窗体设计器生成的代码 "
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
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents _Option3_5 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_4 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_3 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_0 As System.Windows.Forms.RadioButton
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Option2 As System.Windows.Forms.RadioButton
    Public WithEvents Option1 As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents RadioButton0 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_6 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_7 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_8 As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Command2 = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me._Option3_8 = New System.Windows.Forms.RadioButton
        Me._Option3_7 = New System.Windows.Forms.RadioButton
        Me._Option3_6 = New System.Windows.Forms.RadioButton
        Me._Option3_5 = New System.Windows.Forms.RadioButton
        Me._Option3_4 = New System.Windows.Forms.RadioButton
        Me._Option3_3 = New System.Windows.Forms.RadioButton
        Me._Option3_2 = New System.Windows.Forms.RadioButton
        Me._Option3_1 = New System.Windows.Forms.RadioButton
        Me._Option3_0 = New System.Windows.Forms.RadioButton
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Option2 = New System.Windows.Forms.RadioButton
        Me.Option1 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RadioButton0 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.Button1 = New System.Windows.Forms.Button
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.Color.Lime
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(12, 186)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(89, 25)
        Me.Command2.TabIndex = 15
        Me.Command2.Text = "保存系统设置"
        Me.Command2.UseVisualStyleBackColor = False
        Me.Command2.Visible = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Frame1.Controls.Add(Me._Option3_8)
        Me.Frame1.Controls.Add(Me._Option3_7)
        Me.Frame1.Controls.Add(Me._Option3_6)
        Me.Frame1.Controls.Add(Me._Option3_5)
        Me.Frame1.Controls.Add(Me._Option3_4)
        Me.Frame1.Controls.Add(Me._Option3_3)
        Me.Frame1.Controls.Add(Me._Option3_2)
        Me.Frame1.Controls.Add(Me._Option3_1)
        Me.Frame1.Controls.Add(Me._Option3_0)
        Me.Frame1.ForeColor = System.Drawing.Color.White
        Me.Frame1.Location = New System.Drawing.Point(12, 12)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(130, 168)
        Me.Frame1.TabIndex = 14
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "数控系统设置"
        '
        '_Option3_8
        '
        Me._Option3_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_8.ForeColor = System.Drawing.Color.White
        Me._Option3_8.Location = New System.Drawing.Point(7, 48)
        Me._Option3_8.Name = "_Option3_8"
        Me._Option3_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_8.Size = New System.Drawing.Size(105, 16)
        Me._Option3_8.TabIndex = 13
        Me._Option3_8.Text = "广数GSK928TEa"
        Me._Option3_8.UseVisualStyleBackColor = False
        '
        '_Option3_7
        '
        Me._Option3_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_7.ForeColor = System.Drawing.Color.White
        Me._Option3_7.Location = New System.Drawing.Point(7, 144)
        Me._Option3_7.Name = "_Option3_7"
        Me._Option3_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_7.Size = New System.Drawing.Size(120, 16)
        Me._Option3_7.TabIndex = 12
        Me._Option3_7.Text = "标准常规数控系统"
        Me._Option3_7.UseVisualStyleBackColor = False
        '
        '_Option3_6
        '
        Me._Option3_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_6.ForeColor = System.Drawing.Color.White
        Me._Option3_6.Location = New System.Drawing.Point(7, 128)
        Me._Option3_6.Name = "_Option3_6"
        Me._Option3_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_6.Size = New System.Drawing.Size(120, 16)
        Me._Option3_6.TabIndex = 11
        Me._Option3_6.Text = "凯恩帝KND"
        Me._Option3_6.UseVisualStyleBackColor = False
        '
        '_Option3_5
        '
        Me._Option3_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_5.ForeColor = System.Drawing.Color.White
        Me._Option3_5.Location = New System.Drawing.Point(7, 112)
        Me._Option3_5.Name = "_Option3_5"
        Me._Option3_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_5.Size = New System.Drawing.Size(97, 16)
        Me._Option3_5.TabIndex = 10
        Me._Option3_5.Text = "FANUC OTD"
        Me._Option3_5.UseVisualStyleBackColor = False
        '
        '_Option3_4
        '
        Me._Option3_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_4.ForeColor = System.Drawing.Color.White
        Me._Option3_4.Location = New System.Drawing.Point(7, 96)
        Me._Option3_4.Name = "_Option3_4"
        Me._Option3_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_4.Size = New System.Drawing.Size(97, 16)
        Me._Option3_4.TabIndex = 9
        Me._Option3_4.Text = "FANUC 0i"
        Me._Option3_4.UseVisualStyleBackColor = False
        '
        '_Option3_3
        '
        Me._Option3_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_3.ForeColor = System.Drawing.Color.White
        Me._Option3_3.Location = New System.Drawing.Point(7, 80)
        Me._Option3_3.Name = "_Option3_3"
        Me._Option3_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_3.Size = New System.Drawing.Size(113, 16)
        Me._Option3_3.TabIndex = 8
        Me._Option3_3.Text = "西门子801/802"
        Me._Option3_3.UseVisualStyleBackColor = False
        '
        '_Option3_2
        '
        Me._Option3_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_2.ForeColor = System.Drawing.Color.White
        Me._Option3_2.Location = New System.Drawing.Point(7, 64)
        Me._Option3_2.Name = "_Option3_2"
        Me._Option3_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_2.Size = New System.Drawing.Size(86, 16)
        Me._Option3_2.TabIndex = 7
        Me._Option3_2.Text = "华中世纪星"
        Me._Option3_2.UseVisualStyleBackColor = False
        '
        '_Option3_1
        '
        Me._Option3_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_1.ForeColor = System.Drawing.Color.White
        Me._Option3_1.Location = New System.Drawing.Point(7, 32)
        Me._Option3_1.Name = "_Option3_1"
        Me._Option3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_1.Size = New System.Drawing.Size(95, 16)
        Me._Option3_1.TabIndex = 6
        Me._Option3_1.Text = "广数GSK928"
        Me._Option3_1.UseVisualStyleBackColor = False
        '
        '_Option3_0
        '
        Me._Option3_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_0.Checked = True
        Me._Option3_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_0.ForeColor = System.Drawing.Color.White
        Me._Option3_0.Location = New System.Drawing.Point(7, 16)
        Me._Option3_0.Name = "_Option3_0"
        Me._Option3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_0.Size = New System.Drawing.Size(97, 16)
        Me._Option3_0.TabIndex = 5
        Me._Option3_0.TabStop = True
        Me._Option3_0.Text = "广数GSK980"
        Me._Option3_0.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Frame2.Controls.Add(Me.Option2)
        Me.Frame2.Controls.Add(Me.Option1)
        Me.Frame2.ForeColor = System.Drawing.Color.White
        Me.Frame2.Location = New System.Drawing.Point(154, 116)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(95, 65)
        Me.Frame2.TabIndex = 16
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "机床设置"
        '
        'Option2
        '
        Me.Option2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Option2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option2.ForeColor = System.Drawing.Color.White
        Me.Option2.Location = New System.Drawing.Point(8, 40)
        Me.Option2.Name = "Option2"
        Me.Option2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option2.Size = New System.Drawing.Size(65, 17)
        Me.Option2.TabIndex = 3
        Me.Option2.TabStop = True
        Me.Option2.Text = "后刀架"
        Me.Option2.UseVisualStyleBackColor = False
        '
        'Option1
        '
        Me.Option1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Option1.Checked = True
        Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1.ForeColor = System.Drawing.Color.White
        Me.Option1.Location = New System.Drawing.Point(8, 16)
        Me.Option1.Name = "Option1"
        Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option1.Size = New System.Drawing.Size(65, 17)
        Me.Option1.TabIndex = 2
        Me.Option1.TabStop = True
        Me.Option1.Text = "前刀架"
        Me.Option1.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GroupBox2.Controls.Add(Me.RadioButton0)
        Me.GroupBox2.Controls.Add(Me.RadioButton3)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(154, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(95, 98)
        Me.GroupBox2.TabIndex = 18
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "进刀速度选择"
        '
        'RadioButton0
        '
        Me.RadioButton0.AutoSize = True
        Me.RadioButton0.Location = New System.Drawing.Point(8, 20)
        Me.RadioButton0.Name = "RadioButton0"
        Me.RadioButton0.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton0.TabIndex = 3
        Me.RadioButton0.Text = "较低速度"
        Me.RadioButton0.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(8, 74)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(83, 16)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "较快速度２"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(8, 56)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(83, 16)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "较快速度１"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(8, 38)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "正常速度"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Lime
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(219, 186)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 25)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "确定"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'frmLathe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Green
        Me.ClientSize = New System.Drawing.Size(258, 211)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Frame1)
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "frmLathe"
        Me.Text = "选择数控系统及机床"
        Me.Frame1.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
