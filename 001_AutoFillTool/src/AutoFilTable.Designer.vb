<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoFilTable
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FrmA = New System.Windows.Forms.SplitContainer()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.FrmLeft = New System.Windows.Forms.SplitContainer()
        Me.FrmMain = New System.Windows.Forms.SplitContainer()
        Me.lbl_leftInfo = New System.Windows.Forms.Label()
        Me.Panel_srcStyle = New System.Windows.Forms.Panel()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_rightInfo = New System.Windows.Forms.Label()
        Me.Panel_dstStyle = New System.Windows.Forms.Panel()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel_step1 = New System.Windows.Forms.Panel()
        Me.btns2_prev = New System.Windows.Forms.Button()
        Me.btns2_next = New System.Windows.Forms.Button()
        Me.cb_autoRelateAct = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel_step2 = New System.Windows.Forms.Panel()
        Me.btns3_prev = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tb_sep = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Btn_Fill = New System.Windows.Forms.Button()
        Me.cb_mergeSame = New System.Windows.Forms.CheckBox()
        Me.Panel_step0 = New System.Windows.Forms.Panel()
        Me.btns1_next = New System.Windows.Forms.Button()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FlatArea0 = New AutoFillTool.FlatArea()
        Me.FlatArea1 = New AutoFillTool.FlatArea()
        Me.FlatArea2 = New AutoFillTool.FlatArea()
        Me.FlatArea3 = New AutoFillTool.FlatArea()
        CType(Me.FrmA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrmA.Panel1.SuspendLayout()
        Me.FrmA.Panel2.SuspendLayout()
        Me.FrmA.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FrmLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrmLeft.Panel1.SuspendLayout()
        Me.FrmLeft.Panel2.SuspendLayout()
        Me.FrmLeft.SuspendLayout()
        CType(Me.FrmMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrmMain.Panel1.SuspendLayout()
        Me.FrmMain.Panel2.SuspendLayout()
        Me.FrmMain.SuspendLayout()
        Me.Panel_srcStyle.SuspendLayout()
        Me.Panel_dstStyle.SuspendLayout()
        Me.Panel_step1.SuspendLayout()
        Me.Panel_step2.SuspendLayout()
        Me.Panel_step0.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmA
        '
        Me.FrmA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmA.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.FrmA.IsSplitterFixed = True
        Me.FrmA.Location = New System.Drawing.Point(0, 0)
        Me.FrmA.Name = "FrmA"
        '
        'FrmA.Panel1
        '
        Me.FrmA.Panel1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.FrmA.Panel1.Controls.Add(Me.FlowLayoutPanel1)
        '
        'FrmA.Panel2
        '
        Me.FrmA.Panel2.BackColor = System.Drawing.Color.White
        Me.FrmA.Panel2.Controls.Add(Me.FrmLeft)
        Me.FrmA.Size = New System.Drawing.Size(889, 509)
        Me.FrmA.SplitterDistance = 150
        Me.FrmA.SplitterWidth = 1
        Me.FrmA.TabIndex = 0
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.BackColor = System.Drawing.Color.White
        Me.FlowLayoutPanel1.Controls.Add(Me.PictureBox1)
        Me.FlowLayoutPanel1.Controls.Add(Me.FlatArea0)
        Me.FlowLayoutPanel1.Controls.Add(Me.FlatArea1)
        Me.FlowLayoutPanel1.Controls.Add(Me.FlatArea2)
        Me.FlowLayoutPanel1.Controls.Add(Me.FlatArea3)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label10)
        Me.FlowLayoutPanel1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(-5, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(151, 556)
        Me.FlowLayoutPanel1.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.AutoFillTool.My.Resources.Resources.ban
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(147, 116)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Salmon
        Me.Label10.Location = New System.Drawing.Point(9, 392)
        Me.Label10.Margin = New System.Windows.Forms.Padding(9, 40, 3, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(120, 36)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "   自动填表V1.1.0" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "   示例开发团队"
        '
        'FrmLeft
        '
        Me.FrmLeft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FrmLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLeft.Location = New System.Drawing.Point(0, 0)
        Me.FrmLeft.Name = "FrmLeft"
        Me.FrmLeft.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'FrmLeft.Panel1
        '
        Me.FrmLeft.Panel1.Controls.Add(Me.FrmMain)
        '
        'FrmLeft.Panel2
        '
        Me.FrmLeft.Panel2.Controls.Add(Me.Panel_step1)
        Me.FrmLeft.Panel2.Controls.Add(Me.Panel_step2)
        Me.FrmLeft.Panel2.Controls.Add(Me.Panel_step0)
        Me.FrmLeft.Panel2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FrmLeft.Size = New System.Drawing.Size(738, 509)
        Me.FrmLeft.SplitterDistance = 400
        Me.FrmLeft.SplitterWidth = 2
        Me.FrmLeft.TabIndex = 0
        '
        'FrmMain
        '
        Me.FrmMain.BackColor = System.Drawing.Color.White
        Me.FrmMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FrmMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmMain.Location = New System.Drawing.Point(0, 0)
        Me.FrmMain.Name = "FrmMain"
        '
        'FrmMain.Panel1
        '
        Me.FrmMain.Panel1.Controls.Add(Me.lbl_leftInfo)
        Me.FrmMain.Panel1.Controls.Add(Me.Panel_srcStyle)
        Me.FrmMain.Panel1.Controls.Add(Me.Label1)
        '
        'FrmMain.Panel2
        '
        Me.FrmMain.Panel2.Controls.Add(Me.lbl_rightInfo)
        Me.FrmMain.Panel2.Controls.Add(Me.Panel_dstStyle)
        Me.FrmMain.Panel2.Controls.Add(Me.Label2)
        Me.FrmMain.Size = New System.Drawing.Size(738, 400)
        Me.FrmMain.SplitterDistance = 368
        Me.FrmMain.SplitterWidth = 2
        Me.FrmMain.TabIndex = 0
        '
        'lbl_leftInfo
        '
        Me.lbl_leftInfo.AutoSize = True
        Me.lbl_leftInfo.ForeColor = System.Drawing.Color.Black
        Me.lbl_leftInfo.Location = New System.Drawing.Point(34, 67)
        Me.lbl_leftInfo.Name = "lbl_leftInfo"
        Me.lbl_leftInfo.Size = New System.Drawing.Size(287, 12)
        Me.lbl_leftInfo.TabIndex = 5
        Me.lbl_leftInfo.Text = "拖动下方绿色方块到 待填写区的绿色方块中进行关联"
        '
        'Panel_srcStyle
        '
        Me.Panel_srcStyle.Controls.Add(Me.ComboBox1)
        Me.Panel_srcStyle.Controls.Add(Me.Label3)
        Me.Panel_srcStyle.Location = New System.Drawing.Point(36, 32)
        Me.Panel_srcStyle.Name = "Panel_srcStyle"
        Me.Panel_srcStyle.Size = New System.Drawing.Size(285, 32)
        Me.Panel_srcStyle.TabIndex = 3
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"行式", "列式", "行列式"})
        Me.ComboBox1.Location = New System.Drawing.Point(109, 6)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(158, 20)
        Me.ComboBox1.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 12)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "选择区域样式:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(144, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 14)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "源数据"
        '
        'lbl_rightInfo
        '
        Me.lbl_rightInfo.AutoSize = True
        Me.lbl_rightInfo.ForeColor = System.Drawing.Color.Black
        Me.lbl_rightInfo.Location = New System.Drawing.Point(42, 67)
        Me.lbl_rightInfo.Name = "lbl_rightInfo"
        Me.lbl_rightInfo.Size = New System.Drawing.Size(275, 12)
        Me.lbl_rightInfo.TabIndex = 7
        Me.lbl_rightInfo.Text = "拖动下方绿色方块到 源数据的绿色方块中进行关联"
        '
        'Panel_dstStyle
        '
        Me.Panel_dstStyle.Controls.Add(Me.ComboBox2)
        Me.Panel_dstStyle.Controls.Add(Me.Label4)
        Me.Panel_dstStyle.Location = New System.Drawing.Point(42, 32)
        Me.Panel_dstStyle.Name = "Panel_dstStyle"
        Me.Panel_dstStyle.Size = New System.Drawing.Size(286, 32)
        Me.Panel_dstStyle.TabIndex = 5
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {"行式", "列式", "行列式"})
        Me.ComboBox2.Location = New System.Drawing.Point(105, 6)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(158, 20)
        Me.ComboBox2.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 12)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "选择区域样式:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(140, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 14)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "待填写区"
        '
        'Panel_step1
        '
        Me.Panel_step1.Controls.Add(Me.btns2_prev)
        Me.Panel_step1.Controls.Add(Me.btns2_next)
        Me.Panel_step1.Controls.Add(Me.cb_autoRelateAct)
        Me.Panel_step1.Controls.Add(Me.Label6)
        Me.Panel_step1.Location = New System.Drawing.Point(52, -2)
        Me.Panel_step1.Name = "Panel_step1"
        Me.Panel_step1.Size = New System.Drawing.Size(569, 96)
        Me.Panel_step1.TabIndex = 1
        '
        'btns2_prev
        '
        Me.btns2_prev.Location = New System.Drawing.Point(350, 30)
        Me.btns2_prev.Name = "btns2_prev"
        Me.btns2_prev.Size = New System.Drawing.Size(90, 36)
        Me.btns2_prev.TabIndex = 8
        Me.btns2_prev.Text = "上一步"
        Me.btns2_prev.UseVisualStyleBackColor = True
        '
        'btns2_next
        '
        Me.btns2_next.Location = New System.Drawing.Point(459, 30)
        Me.btns2_next.Name = "btns2_next"
        Me.btns2_next.Size = New System.Drawing.Size(90, 36)
        Me.btns2_next.TabIndex = 7
        Me.btns2_next.Text = "下一步"
        Me.btns2_next.UseVisualStyleBackColor = True
        '
        'cb_autoRelateAct
        '
        Me.cb_autoRelateAct.AutoSize = True
        Me.cb_autoRelateAct.Location = New System.Drawing.Point(305, 74)
        Me.cb_autoRelateAct.Name = "cb_autoRelateAct"
        Me.cb_autoRelateAct.Size = New System.Drawing.Size(264, 16)
        Me.cb_autoRelateAct.TabIndex = 3
        Me.cb_autoRelateAct.Text = "自动关联字段(按顺序，从上至下，从左至右)"
        Me.cb_autoRelateAct.UseVisualStyleBackColor = True
        Me.cb_autoRelateAct.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(299, 84)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "1.使用鼠标拖动一个方块到另一个方块进行关联。 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "提示：右击方" &
    "块可以Excel中查看本方块对应的单元格。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "绿色方块表示未关联，其他颜色表示已经关联了。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Panel_step2
        '
        Me.Panel_step2.Controls.Add(Me.btns3_prev)
        Me.Panel_step2.Controls.Add(Me.Label9)
        Me.Panel_step2.Controls.Add(Me.tb_sep)
        Me.Panel_step2.Controls.Add(Me.Label8)
        Me.Panel_step2.Controls.Add(Me.Btn_Fill)
        Me.Panel_step2.Controls.Add(Me.cb_mergeSame)
        Me.Panel_step2.Location = New System.Drawing.Point(81, 6)
        Me.Panel_step2.Name = "Panel_step2"
        Me.Panel_step2.Size = New System.Drawing.Size(656, 73)
        Me.Panel_step2.TabIndex = 2
        '
        'btns3_prev
        '
        Me.btns3_prev.Location = New System.Drawing.Point(363, 18)
        Me.btns3_prev.Name = "btns3_prev"
        Me.btns3_prev.Size = New System.Drawing.Size(90, 36)
        Me.btns3_prev.TabIndex = 7
        Me.btns3_prev.Text = "上一步"
        Me.btns3_prev.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(140, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 12)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "连接起来"
        '
        'tb_sep
        '
        Me.tb_sep.Location = New System.Drawing.Point(91, 43)
        Me.tb_sep.Name = "tb_sep"
        Me.tb_sep.Size = New System.Drawing.Size(47, 21)
        Me.tb_sep.TabIndex = 3
        Me.tb_sep.Text = ","
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(32, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 12)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "重复项用"
        '
        'Btn_Fill
        '
        Me.Btn_Fill.Location = New System.Drawing.Point(513, 18)
        Me.Btn_Fill.Name = "Btn_Fill"
        Me.Btn_Fill.Size = New System.Drawing.Size(101, 40)
        Me.Btn_Fill.TabIndex = 1
        Me.Btn_Fill.Text = "完成填表"
        Me.Btn_Fill.UseVisualStyleBackColor = True
        '
        'cb_mergeSame
        '
        Me.cb_mergeSame.AutoSize = True
        Me.cb_mergeSame.Location = New System.Drawing.Point(34, 18)
        Me.cb_mergeSame.Name = "cb_mergeSame"
        Me.cb_mergeSame.Size = New System.Drawing.Size(228, 16)
        Me.cb_mergeSame.TabIndex = 0
        Me.cb_mergeSame.Text = "合并单元格包含的单元格都视为同一值"
        Me.cb_mergeSame.UseVisualStyleBackColor = True
        '
        'Panel_step0
        '
        Me.Panel_step0.Controls.Add(Me.btns1_next)
        Me.Panel_step0.Controls.Add(Me.LinkLabel2)
        Me.Panel_step0.Controls.Add(Me.LinkLabel1)
        Me.Panel_step0.Controls.Add(Me.Label7)
        Me.Panel_step0.Controls.Add(Me.Label5)
        Me.Panel_step0.Location = New System.Drawing.Point(3, 9)
        Me.Panel_step0.Name = "Panel_step0"
        Me.Panel_step0.Size = New System.Drawing.Size(695, 100)
        Me.Panel_step0.TabIndex = 0
        '
        'btns1_next
        '
        Me.btns1_next.Location = New System.Drawing.Point(385, 21)
        Me.btns1_next.Name = "btns1_next"
        Me.btns1_next.Size = New System.Drawing.Size(90, 36)
        Me.btns1_next.TabIndex = 6
        Me.btns1_next.Text = "下一步"
        Me.btns1_next.UseVisualStyleBackColor = True
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel2.Location = New System.Drawing.Point(383, 79)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(77, 12)
        Me.LinkLabel2.TabIndex = 5
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = ">> 演示动画1"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel1.Location = New System.Drawing.Point(466, 79)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel1.TabIndex = 4
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = " 演示动画2"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(21, 79)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(329, 12)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "提示： 右键粉色方块，可以在Excel中查看当前的选取区域。"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(21, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(251, 36)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "1.选择区域样式" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.点击上方的粉色方块，从Excel中选取单元格" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'FlatArea0
        '
        Me.FlatArea0.BackColor = System.Drawing.Color.White
        Me.FlatArea0.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlatArea0.EnableHover = False
        Me.FlatArea0.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FlatArea0.Location = New System.Drawing.Point(3, 122)
        Me.FlatArea0.Margin = New System.Windows.Forms.Padding(3, 0, 3, 1)
        Me.FlatArea0.Name = "FlatArea0"
        Me.FlatArea0.Size = New System.Drawing.Size(148, 100)
        Me.FlatArea0.TabIndex = 1
        Me.FlatArea0.Text = "当前:选择区域" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "步骤1/3" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.FlatArea0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FlatArea1
        '
        Me.FlatArea1.BackColor = System.Drawing.Color.LightBlue
        Me.FlatArea1.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlatArea1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FlatArea1.Location = New System.Drawing.Point(3, 191)
        Me.FlatArea1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 1)
        Me.FlatArea1.Name = "FlatArea1"
        Me.FlatArea1.Size = New System.Drawing.Size(148, 68)
        Me.FlatArea1.TabIndex = 2
        Me.FlatArea1.Text = "二. 字段关联"
        Me.FlatArea1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FlatArea2
        '
        Me.FlatArea2.BackColor = System.Drawing.Color.LightBlue
        Me.FlatArea2.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlatArea2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FlatArea2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FlatArea2.Location = New System.Drawing.Point(3, 260)
        Me.FlatArea2.Margin = New System.Windows.Forms.Padding(3, 0, 3, 1)
        Me.FlatArea2.Name = "FlatArea2"
        Me.FlatArea2.Size = New System.Drawing.Size(148, 68)
        Me.FlatArea2.TabIndex = 3
        Me.FlatArea2.Text = "三. 确认填表"
        Me.FlatArea2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FlatArea3
        '
        Me.FlatArea3.BackColor = System.Drawing.Color.LightBlue
        Me.FlatArea3.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlatArea3.EnableHover = True
        Me.FlatArea3.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FlatArea3.ForeColor = System.Drawing.Color.Firebrick
        Me.FlatArea3.Location = New System.Drawing.Point(3, 283)
        Me.FlatArea3.Margin = New System.Windows.Forms.Padding(3, 0, 3, 1)
        Me.FlatArea3.Name = "FlatArea3"
        Me.FlatArea3.Size = New System.Drawing.Size(148, 68)
        Me.FlatArea3.TabIndex = 4
        Me.FlatArea3.Text = "退出"
        Me.FlatArea3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AutoFilTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(889, 509)
        Me.Controls.Add(Me.FrmA)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "AutoFilTable"
        Me.Text = "自动填表"
        Me.FrmA.Panel1.ResumeLayout(False)
        Me.FrmA.Panel2.ResumeLayout(False)
        CType(Me.FrmA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrmA.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrmLeft.Panel1.ResumeLayout(False)
        Me.FrmLeft.Panel2.ResumeLayout(False)
        CType(Me.FrmLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrmLeft.ResumeLayout(False)
        Me.FrmMain.Panel1.ResumeLayout(False)
        Me.FrmMain.Panel1.PerformLayout()
        Me.FrmMain.Panel2.ResumeLayout(False)
        Me.FrmMain.Panel2.PerformLayout()
        CType(Me.FrmMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrmMain.ResumeLayout(False)
        Me.Panel_srcStyle.ResumeLayout(False)
        Me.Panel_srcStyle.PerformLayout()
        Me.Panel_dstStyle.ResumeLayout(False)
        Me.Panel_dstStyle.PerformLayout()
        Me.Panel_step1.ResumeLayout(False)
        Me.Panel_step1.PerformLayout()
        Me.Panel_step2.ResumeLayout(False)
        Me.Panel_step2.PerformLayout()
        Me.Panel_step0.ResumeLayout(False)
        Me.Panel_step0.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrmA As System.Windows.Forms.SplitContainer
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents FlatArea0 As FlatArea
    Friend WithEvents FlatArea1 As FlatArea
    Friend WithEvents FlatArea2 As FlatArea
    Friend WithEvents FlatArea3 As FlatArea
    Friend WithEvents FrmLeft As System.Windows.Forms.SplitContainer
    Friend WithEvents FrmMain As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel_srcStyle As System.Windows.Forms.Panel
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel_dstStyle As System.Windows.Forms.Panel
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel_step1 As System.Windows.Forms.Panel
    Friend WithEvents Panel_step2 As System.Windows.Forms.Panel
    Friend WithEvents Panel_step0 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cb_mergeSame As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Btn_Fill As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tb_sep As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cb_autoRelateAct As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lbl_leftInfo As System.Windows.Forms.Label
    Friend WithEvents lbl_rightInfo As System.Windows.Forms.Label
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents btns1_next As System.Windows.Forms.Button
    Friend WithEvents btns3_prev As System.Windows.Forms.Button
    Friend WithEvents btns2_prev As System.Windows.Forms.Button
    Friend WithEvents btns2_next As System.Windows.Forms.Button

End Class
