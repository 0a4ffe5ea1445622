<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ts_Save = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Stat_Excel = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.fl_frm = New System.Windows.Forms.FlowLayoutPanel()
        Me.fl_op = New System.Windows.Forms.FlowLayoutPanel()
        Me.fl_AllAttrs = New System.Windows.Forms.FlowLayoutPanel()
        Me.fl_attr = New System.Windows.Forms.FlowLayoutPanel()
        Me.fl_cal = New System.Windows.Forms.FlowLayoutPanel()
        Me.fl_AllObjects = New System.Windows.Forms.FlowLayoutPanel()
        Me.fl_object = New System.Windows.Forms.FlowLayoutPanel()
        Me.fl_speicalObject = New System.Windows.Forms.FlowLayoutPanel()
        Me.fl_foreachObject = New System.Windows.Forms.FlowLayoutPanel()
        Me.main = New System.Windows.Forms.FlowLayoutPanel()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.TxtStat = New System.Windows.Forms.ToolStripLabel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存StripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.关闭ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.生成ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.帮助ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.例子1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.例子2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.查看帮助文档ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.关于方方格子ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ts_New = New System.Windows.Forms.ToolStripButton()
        Me.ts_Open = New System.Windows.Forms.ToolStripButton()
        Me.btn_Pharse = New System.Windows.Forms.ToolStripButton()
        Me.btn_VBA = New System.Windows.Forms.ToolStripButton()
        Me.btn_attachExcel = New System.Windows.Forms.ToolStripButton()
        Me.btn_Exec = New System.Windows.Forms.ToolStripButton()
        Me.btn_Undo = New System.Windows.Forms.ToolStripButton()
        Me.新建ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打开ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.执行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.重新解析ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.生成VBAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.fl_AllAttrs.SuspendLayout()
        Me.fl_AllObjects.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_New, Me.ts_Open, Me.ts_Save, Me.ToolStripSeparator6, Me.btn_Pharse, Me.btn_VBA, Me.ToolStripSeparator2, Me.Stat_Excel, Me.btn_attachExcel, Me.btn_Exec, Me.btn_Undo, Me.ToolStripSeparator1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 25)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(937, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ts_Save
        '
        Me.ts_Save.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ts_Save.Image = My.Resources.Resources.save
        Me.ts_Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ts_Save.Name = "ts_Save"
        Me.ts_Save.Size = New System.Drawing.Size(23, 22)
        Me.ts_Save.Text = "保存"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'Stat_Excel
        '
        Me.Stat_Excel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Stat_Excel.Name = "Stat_Excel"
        Me.Stat_Excel.Size = New System.Drawing.Size(23, 22)
        Me.Stat_Excel.Text = "---"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FlowLayoutPanel1.Controls.Add(Me.fl_frm)
        Me.FlowLayoutPanel1.Controls.Add(Me.fl_op)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 50)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(152, 438)
        Me.FlowLayoutPanel1.TabIndex = 1
        '
        'fl_frm
        '
        Me.fl_frm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fl_frm.Location = New System.Drawing.Point(3, 3)
        Me.fl_frm.Name = "fl_frm"
        Me.fl_frm.Size = New System.Drawing.Size(141, 100)
        Me.fl_frm.TabIndex = 1
        '
        'fl_op
        '
        Me.fl_op.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fl_op.Location = New System.Drawing.Point(3, 109)
        Me.fl_op.Name = "fl_op"
        Me.fl_op.Size = New System.Drawing.Size(141, 208)
        Me.fl_op.TabIndex = 0
        '
        'fl_AllAttrs
        '
        Me.fl_AllAttrs.AutoScroll = True
        Me.fl_AllAttrs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fl_AllAttrs.Controls.Add(Me.fl_attr)
        Me.fl_AllAttrs.Controls.Add(Me.fl_cal)
        Me.fl_AllAttrs.Dock = System.Windows.Forms.DockStyle.Right
        Me.fl_AllAttrs.Location = New System.Drawing.Point(778, 50)
        Me.fl_AllAttrs.Name = "fl_AllAttrs"
        Me.fl_AllAttrs.Size = New System.Drawing.Size(159, 438)
        Me.fl_AllAttrs.TabIndex = 2
        '
        'fl_attr
        '
        Me.fl_attr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fl_attr.Location = New System.Drawing.Point(3, 3)
        Me.fl_attr.Name = "fl_attr"
        Me.fl_attr.Size = New System.Drawing.Size(134, 100)
        Me.fl_attr.TabIndex = 3
        '
        'fl_cal
        '
        Me.fl_cal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fl_cal.Location = New System.Drawing.Point(3, 109)
        Me.fl_cal.Name = "fl_cal"
        Me.fl_cal.Size = New System.Drawing.Size(134, 100)
        Me.fl_cal.TabIndex = 4
        '
        'fl_AllObjects
        '
        Me.fl_AllObjects.AutoScroll = True
        Me.fl_AllObjects.BackColor = System.Drawing.SystemColors.Control
        Me.fl_AllObjects.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fl_AllObjects.Controls.Add(Me.fl_object)
        Me.fl_AllObjects.Controls.Add(Me.fl_speicalObject)
        Me.fl_AllObjects.Controls.Add(Me.fl_foreachObject)
        Me.fl_AllObjects.Dock = System.Windows.Forms.DockStyle.Right
        Me.fl_AllObjects.Location = New System.Drawing.Point(620, 50)
        Me.fl_AllObjects.Name = "fl_AllObjects"
        Me.fl_AllObjects.Size = New System.Drawing.Size(158, 438)
        Me.fl_AllObjects.TabIndex = 3
        '
        'fl_object
        '
        Me.fl_object.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fl_object.Location = New System.Drawing.Point(3, 3)
        Me.fl_object.Name = "fl_object"
        Me.fl_object.Size = New System.Drawing.Size(133, 100)
        Me.fl_object.TabIndex = 2
        '
        'fl_speicalObject
        '
        Me.fl_speicalObject.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fl_speicalObject.Location = New System.Drawing.Point(3, 109)
        Me.fl_speicalObject.Name = "fl_speicalObject"
        Me.fl_speicalObject.Size = New System.Drawing.Size(133, 100)
        Me.fl_speicalObject.TabIndex = 3
        '
        'fl_foreachObject
        '
        Me.fl_foreachObject.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fl_foreachObject.Location = New System.Drawing.Point(3, 215)
        Me.fl_foreachObject.Name = "fl_foreachObject"
        Me.fl_foreachObject.Size = New System.Drawing.Size(133, 100)
        Me.fl_foreachObject.TabIndex = 4
        '
        'main
        '
        Me.main.AutoScroll = True
        Me.main.BackColor = System.Drawing.Color.White
        Me.main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.main.Location = New System.Drawing.Point(0, 0)
        Me.main.Name = "main"
        Me.main.Padding = New System.Windows.Forms.Padding(2)
        Me.main.Size = New System.Drawing.Size(466, 298)
        Me.main.TabIndex = 2
        '
        'ToolStrip2
        '
        Me.ToolStrip2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TxtStat})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 488)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(937, 25)
        Me.ToolStrip2.TabIndex = 5
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'TxtStat
        '
        Me.TxtStat.Name = "TxtStat"
        Me.TxtStat.Size = New System.Drawing.Size(32, 22)
        Me.TxtStat.Text = "就绪"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.生成ToolStripMenuItem, Me.帮助ToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(937, 25)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.新建ToolStripMenuItem, Me.打开ToolStripMenuItem1, Me.保存StripMenuItem2, Me.ToolStripSeparator3, Me.关闭ToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(44, 21)
        Me.ToolStripMenuItem1.Text = "文件"
        '
        '保存StripMenuItem2
        '
        Me.保存StripMenuItem2.Image = My.Resources.Resources.save
        Me.保存StripMenuItem2.Name = "保存StripMenuItem2"
        Me.保存StripMenuItem2.Size = New System.Drawing.Size(152, 22)
        Me.保存StripMenuItem2.Text = "保存"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(97, 6)
        '
        '关闭ToolStripMenuItem
        '
        Me.关闭ToolStripMenuItem.Name = "关闭ToolStripMenuItem"
        Me.关闭ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.关闭ToolStripMenuItem.Text = "关闭"
        '
        '生成ToolStripMenuItem
        '
        Me.生成ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.执行ToolStripMenuItem, Me.ToolStripSeparator5, Me.重新解析ToolStripMenuItem, Me.生成VBAToolStripMenuItem})
        Me.生成ToolStripMenuItem.Name = "生成ToolStripMenuItem"
        Me.生成ToolStripMenuItem.Size = New System.Drawing.Size(44, 21)
        Me.生成ToolStripMenuItem.Text = "生成"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(145, 6)
        '
        '帮助ToolStripMenuItem
        '
        Me.帮助ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.例子1ToolStripMenuItem, Me.例子2ToolStripMenuItem, Me.ToolStripSeparator7, Me.查看帮助文档ToolStripMenuItem, Me.关于方方格子ToolStripMenuItem})
        Me.帮助ToolStripMenuItem.Name = "帮助ToolStripMenuItem"
        Me.帮助ToolStripMenuItem.Size = New System.Drawing.Size(44, 21)
        Me.帮助ToolStripMenuItem.Text = "帮助"
        '
        '例子1ToolStripMenuItem
        '
        Me.例子1ToolStripMenuItem.Name = "例子1ToolStripMenuItem"
        Me.例子1ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.例子1ToolStripMenuItem.Text = "演示例子1"
        '
        '例子2ToolStripMenuItem
        '
        Me.例子2ToolStripMenuItem.Name = "例子2ToolStripMenuItem"
        Me.例子2ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.例子2ToolStripMenuItem.Text = "演示例子2"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(145, 6)
        '
        '查看帮助文档ToolStripMenuItem
        '
        Me.查看帮助文档ToolStripMenuItem.Name = "查看帮助文档ToolStripMenuItem"
        Me.查看帮助文档ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.查看帮助文档ToolStripMenuItem.Text = "查看帮助"
        '
        '关于方方格子ToolStripMenuItem
        '
        Me.关于方方格子ToolStripMenuItem.Name = "关于方方格子ToolStripMenuItem"
        Me.关于方方格子ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.关于方方格子ToolStripMenuItem.Text = "关于方方格子"
        '
        'ListView1
        '
        Me.ListView1.AllowDrop = True
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(466, 133)
        Me.ListView1.TabIndex = 8
        Me.ListView1.TileSize = New System.Drawing.Size(128, 30)
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(152, 50)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.main)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ListView1)
        Me.SplitContainer1.Size = New System.Drawing.Size(468, 438)
        Me.SplitContainer1.SplitterDistance = 300
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 7
        '
        'ts_New
        '
        Me.ts_New.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ts_New.Image = My.Resources.Resources._new
        Me.ts_New.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ts_New.Name = "ts_New"
        Me.ts_New.Size = New System.Drawing.Size(23, 22)
        Me.ts_New.Text = "新建"
        '
        'ts_Open
        '
        Me.ts_Open.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ts_Open.Image = My.Resources.Resources.open1
        Me.ts_Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ts_Open.Name = "ts_Open"
        Me.ts_Open.Size = New System.Drawing.Size(23, 22)
        Me.ts_Open.Text = "打开"
        '
        'btn_Pharse
        '
        Me.btn_Pharse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pharse.Image = My.Resources.Resources.reload
        Me.btn_Pharse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pharse.Name = "btn_Pharse"
        Me.btn_Pharse.Size = New System.Drawing.Size(23, 22)
        Me.btn_Pharse.Text = "重新解析"
        '
        'btn_VBA
        '
        Me.btn_VBA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_VBA.Image = My.Resources.Resources.compile1
        Me.btn_VBA.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_VBA.Name = "btn_VBA"
        Me.btn_VBA.Size = New System.Drawing.Size(23, 22)
        Me.btn_VBA.Text = "生成VBA"
        '
        'btn_attachExcel
        '
        Me.btn_attachExcel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_attachExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_attachExcel.Image = My.Resources.Resources.connect
        Me.btn_attachExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_attachExcel.Name = "btn_attachExcel"
        Me.btn_attachExcel.Size = New System.Drawing.Size(23, 22)
        Me.btn_attachExcel.Text = "重新连接Excel"
        '
        'btn_Exec
        '
        Me.btn_Exec.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Exec.Image = My.Resources.Resources.exec
        Me.btn_Exec.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Exec.Name = "btn_Exec"
        Me.btn_Exec.Size = New System.Drawing.Size(23, 22)
        Me.btn_Exec.Text = "执行"
        '
        'btn_Undo
        '
        Me.btn_Undo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Undo.Image = My.Resources.Resources.undo1
        Me.btn_Undo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Undo.Name = "btn_Undo"
        Me.btn_Undo.Size = New System.Drawing.Size(23, 22)
        Me.btn_Undo.Text = "撤销执行"
        '
        '新建ToolStripMenuItem
        '
        Me.新建ToolStripMenuItem.Image = CType(resources.GetObject("新建ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.新建ToolStripMenuItem.Name = "新建ToolStripMenuItem"
        Me.新建ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.新建ToolStripMenuItem.Text = "新建"
        '
        '打开ToolStripMenuItem1
        '
        Me.打开ToolStripMenuItem1.Image = My.Resources.Resources.open1
        Me.打开ToolStripMenuItem1.Name = "打开ToolStripMenuItem1"
        Me.打开ToolStripMenuItem1.Size = New System.Drawing.Size(100, 22)
        Me.打开ToolStripMenuItem1.Text = "打开"
        '
        '执行ToolStripMenuItem
        '
        Me.执行ToolStripMenuItem.Image = My.Resources.Resources.exec
        Me.执行ToolStripMenuItem.Name = "执行ToolStripMenuItem"
        Me.执行ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.执行ToolStripMenuItem.Text = "执行"
        '
        '重新解析ToolStripMenuItem
        '
        Me.重新解析ToolStripMenuItem.Image = My.Resources.Resources.reload
        Me.重新解析ToolStripMenuItem.Name = "重新解析ToolStripMenuItem"
        Me.重新解析ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.重新解析ToolStripMenuItem.Text = "重新解析"
        '
        '生成VBAToolStripMenuItem
        '
        Me.生成VBAToolStripMenuItem.Image = My.Resources.Resources.compile1
        Me.生成VBAToolStripMenuItem.Name = "生成VBAToolStripMenuItem"
        Me.生成VBAToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.生成VBAToolStripMenuItem.Text = "生成VBA代码"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(937, 513)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.fl_AllObjects)
        Me.Controls.Add(Me.fl_AllAttrs)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "Ixdeto 1.2"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.fl_AllAttrs.ResumeLayout(False)
        Me.fl_AllObjects.ResumeLayout(False)
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents fl_AllAttrs As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents fl_AllObjects As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents fl_op As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents fl_frm As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Stat_Excel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents fl_object As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents fl_speicalObject As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents fl_foreachObject As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents fl_attr As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents fl_cal As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents main As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btn_Pharse As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_VBA As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents TxtStat As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btn_attachExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Exec As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Undo As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 新建ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 生成ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 帮助ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ts_New As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 打开ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 关闭ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 生成VBAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 执行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 查看帮助文档ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 关于方方格子ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ts_Open As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 重新解析ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 例子1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 例子2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents 保存StripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ts_Save As System.Windows.Forms.ToolStripButton
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
End Class
