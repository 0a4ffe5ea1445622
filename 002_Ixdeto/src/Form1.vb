''' <summary>
''' Main editor window. It loads a grammar into m_LotDoc and shows its items as clickable labels in
''' category panels, loads a .lot document into controls inside main, and lets the user pick a text
''' slot and then a label to add or replace functions, objects and attributes. Each label's
''' visibility comes from a flag (bShow) on its grammar item: the EnableBtns and DisableBtns
''' routines set the flags, then ShowLableCtls rebuilds the panels, so flags must be set before the
''' redraw. After each edit, DoLimits refreshes dependent choices and DoCheckAll lists problems in
''' ListView1, keyed by item ID; selecting a problem moves the highlight through SetNewFocus.
''' Execution turns the document into VBA with VBAGen, backs up the active workbook through
''' BackupSheet, and runs the code through ExecBas. m_LotDoc, m_SelectID and m_SelectControl are the
''' state the handlers share.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Discards what BackupSheet holds for undo when the window closes.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        BackupSheet.ClearAllBackupSheet()
    End Sub

    ''' <summary>
    ''' The order matters: m_LotDoc and its grammar must exist before ShowLableCtls reads m_GrmDic,
    ''' and RefreshMenuBtns runs last so it sees whether a document was loaded from the command
    ''' line.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ListView1.Columns.Add("提示", 1420)

        Dim bExpire As Boolean = True
        If Now.Year >= 2015 Then
            If Now.Month >= 6 Then
                bExpire = True
            Else
                bExpire = False
            End If
        Else
            bExpire = False
        End If

        If bExpire = True Then
            MsgBox("本测试版已过期，请到主页下载最新版本。 www.velnomex.com")
            Me.Close()
            Application.Exit()
        End If

        ' The grammar path is built from the application base directory; LoadGrammar fills
        ' m_GrmDic, which every palette routine below iterates.
        Dim GrammarXml As String = System.AppDomain.CurrentDomain.BaseDirectory & "\\Microsoft.NetFrame.DataFormat3.dll"
        m_LotDoc = New LotDoc(Me)
        m_LotDoc.SetGrammarXmlPath(GrammarXml)
        m_LotDoc.LoadGrammar()

        ' Builds the category panels once at start-up; with no field selected yet, only the items
        ' whose bShow flag is already set appear.
        ShowLableCtls()

        ' The status bar shows whether an Excel instance was found; btn_attachExcel repeats this
        ' attempt on demand.
        If OpExcel.Instance.AttachExcel() Then
            Stat_Excel.Text = "已连接至Excel."
        Else
            Stat_Excel.Text = "未检测到Excel程序，请打开Excel文件"
        End If

        ' Element 0 is the program itself, so two or more entries mean a path was passed at
        ' launch; that file is opened exactly as ts_Open would open it.
        Dim Args() As String = System.Environment.GetCommandLineArgs()

        If Args.Count >= 2 Then
            Dim FilePath As String
            FilePath = Args(1)
            m_LotDoc.SetLotXmlPath(FilePath)
            ReloadLotXml("")
        End If


        Me.RefreshMenuBtns()
    End Sub

    ''' <summary>
    ''' 根据Lot文件是否加载过，刷新菜单状态
    ''' </summary>
    Public Function RefreshMenuBtns()
        ' Errors raised while the buttons are updated are skipped. Everything starts disabled.
        ' Execute, re-parse and VBA come back only when the loaded document has at least one
        ' top-level function. Undo is never re-enabled here; only a successful btn_Exec_Click
        ' turns it on.
        On Error Resume Next
        Me.btn_Exec.Enabled = False
        Me.btn_Undo.Enabled = False
        Me.btn_Pharse.Enabled = False
        Me.btn_VBA.Enabled = False

        Me.执行ToolStripMenuItem.Enabled = False
        Me.重新解析ToolStripMenuItem.Enabled = False
        Me.生成VBAToolStripMenuItem.Enabled = False
        ' Close is set on first and turned off again at the end when the function list is missing
        ' or empty, so it ends enabled only together with the other buttons.
        Me.关闭ToolStripMenuItem.Enabled = True

        If m_LotDoc.m_LotXmlFunList IsNot Nothing AndAlso m_LotDoc.m_LotXmlFunList.Count > 0 Then
            Me.btn_Exec.Enabled = True
            Me.btn_Pharse.Enabled = True
            Me.btn_VBA.Enabled = True
            Me.执行ToolStripMenuItem.Enabled = True
            Me.重新解析ToolStripMenuItem.Enabled = True
            Me.生成VBAToolStripMenuItem.Enabled = True
            Return Nothing
        End If

        Me.关闭ToolStripMenuItem.Enabled = False
        Return Nothing
    End Function

    ''' <summary>
    ''' Lets the user retry the Excel connection, for example after opening a workbook once the
    ''' program is running.
    ''' </summary>
    Private Sub btn_attachExcel_Click(sender As Object, e As EventArgs) Handles btn_attachExcel.Click

        If OpExcel.Instance.AttachExcel() Then
            Stat_Excel.Text = "已连接至Excel."
        Else
            Stat_Excel.Text = "未检测到Excel程序，请打开Excel文件"
        End If
    End Sub

    ''' <summary>
    ''' An empty path means no document is open; re-parsing reloads the file from disk and rebuilds
    ''' every control.
    ''' </summary>
    Private Sub btn_Pharse_Click(sender As Object, e As EventArgs) Handles btn_Pharse.Click

        If Me.m_LotDoc.m_LotXmlFilePath = "" Then
            MsgBox("Lot文件未打开.")
            Exit Sub
        End If

        ' An empty selectID makes ReloadLotXml reset the selection instead of restoring a focus.
        Me.ReloadLotXml("")
    End Sub

    ''' <summary>
    ''' Exports without running. Any message that DoCheckAll puts in the list stops the export
    ''' before the save dialog appears.
    ''' </summary>
    Private Sub btn_VBA_Click(sender As Object, e As EventArgs) Handles btn_VBA.Click

        If DoCheckAll() = False Then
            MsgBox("生成发生错误！请重新检查代码。")
            Exit Sub
        End If

        Dim dialog As New SaveFileDialog
        dialog.Filter = "记事本文件(*.txt)|*.txt"
        dialog.Title = "VBA代码存放位置"
        dialog.FileName = "Lotex生成的VBA"


        ' 显示对话框让用户选择文件  
        If dialog.ShowDialog() <> DialogResult.OK Then
            Return
        End If

        Dim szFileName As String
        szFileName = dialog.FileName

        Dim ErrString As String = ""
        Dim szVBACode As String

        ' CreateVBACode reports problems through ErrString, passed by reference; any text there
        ' cancels the save, so no partial file is written.
        szVBACode = VBAGen.CreateVBACode(m_LotDoc.m_LotXmlFunList, ErrString)

        If ErrString.Length > 0 Then
            MsgBox(ErrString)
            Exit Sub
        End If

        ' 保存文件
        Using writer As New System.IO.StreamWriter(szFileName, False, System.Text.Encoding.Default)
            If writer IsNot Nothing Then
                writer.Write(szVBACode)
            End If
        End Using

        Me.TxtStat.Text = "已生成VBA代码."
    End Sub

    ''' <summary>
    ''' Any runtime error from here on jumps to Exec_Err, which shows the error text in the status
    ''' bar instead of throwing.
    ''' </summary>
    Private Sub btn_Exec_Click(sender As Object, e As EventArgs) Handles btn_Exec.Click

        On Error GoTo Exec_Err

        ' Returns silently when no document is open; the menu item is normally disabled in that
        ' state anyway.
        If Me.m_LotDoc.m_LotXmlFilePath = "" Then
            Exit Sub
        End If

        ' Needs a live Excel connection, because the backup and the macro run both go through
        ' OpExcel's application object.
        If OpExcel.Instance.isExcelConnected() = False Then
            MsgBox("Excel文件未打开！")
            Exit Sub
        End If

        ' The same validation gate as the VBA export: nothing runs while the check list holds any
        ' message.
        If DoCheckAll() = False Then
            MsgBox("生成发生错误！请重新检查代码。")
            Exit Sub
        End If

        Dim ErrString As String = ""
        Dim szVBACode As String

        szVBACode = VBAGen.CreateVBACode(m_LotDoc.m_LotXmlFunList, ErrString)

        If ErrString.Length > 0 Then
            MsgBox(ErrString)
            Exit Sub
        End If

        ' A fixed file in the base directory is overwritten on every run and then handed to
        ' ExecBas.
        Dim FileName As String = AppDomain.CurrentDomain.BaseDirectory & "\\LotVBA.Txt"

        Using writer As New System.IO.StreamWriter(FileName, False, System.Text.Encoding.Default)
            If writer IsNot Nothing Then
                writer.Write(szVBACode)
            End If
        End Using

        Me.TxtStat.Text = "已生成VBA代码."

        '备份Sheet
        BackupSheet.do_store(OpExcel.Instance.GetXlApp.ActiveWorkbook)
        ' This runs only after the active workbook was backed up, so Undo has a state to return
        ' to; the file written above is passed along with two fixed name strings.
        ExecBas.ExecMacroFun(FileName, "VelnoMex_Ixdeto", "Ixdeto_Main")
        ' This is reached only if the macro call returned without error; an error jumps to
        ' Exec_Err and leaves Undo as it was.
        btn_Undo.Enabled = True

        TxtStat.Text = "已执行代码."

        Exit Sub

' Err.Description holds the message of whichever step failed: the file write, the backup or the
' macro.
Exec_Err:
        Me.TxtStat.Text = "执行过程中发生错误: " & Err.Description
    End Sub

    ''' <summary>
    ''' Undo is a single step: the button is disabled after one use and comes back only after the
    ''' next successful execute.
    ''' </summary>
    Private Sub btn_Undo_Click(sender As Object, e As EventArgs) Handles btn_Undo.Click
        BackupSheet.undo_proc()
        Me.btn_Undo.Enabled = False
    End Sub

    ''' <summary>
    ''' A new document is created by writing the template text to the chosen file and then opening
    ''' that file, so it goes through the same load path as ts_Open.
    ''' </summary>
    Private Sub ts_New_Click(sender As Object, e As EventArgs) Handles ts_New.Click
        '新建文档
        Dim dialog As New SaveFileDialog
        dialog.Filter = "Lot Files(*.lot)|*.lot"
        dialog.Title = "新建 - 文档存放位置"
        dialog.FileName = "Lotex文档1"


        ' 显示对话框让用户选择文件  
        If dialog.ShowDialog() <> DialogResult.OK Then
            Return
        End If

        Dim szFileName As String
        szFileName = dialog.FileName

        ' GetNewLotFormatString supplies the initial document content that is written to disk.
        Dim szContent As String = m_LotDoc.GetNewLotFormatString

        ' 保存文件
        Using writer As New System.IO.StreamWriter(szFileName, False, System.Text.Encoding.Default)
            If writer IsNot Nothing Then
                writer.Write(szContent)
            End If
        End Using

        ' The path is set before ReloadLotXml because the reload reads the file from
        ' m_LotXmlFilePath.
        m_LotDoc.SetLotXmlPath(szFileName)

        ReloadLotXml("")
    End Sub

    Private Sub ts_Open_Click(sender As Object, e As EventArgs) Handles ts_Open.Click
        '打开文档
        ' 创建打开对话框
        Dim dialog As New OpenFileDialog
        dialog.Filter = "Lot Files(*.lot)|*.lot"

        ' 显示对话框让用户选择文件  
        If dialog.ShowDialog() <> DialogResult.OK Then
            Return
        End If

        ' Cancelling the dialog returns above, so the current document stays loaded.
        m_LotDoc.SetLotXmlPath(dialog.FileName)
        ReloadLotXml("")
    End Sub

    ''' <summary>
    ''' There is no path prompt here; m_LotDoc writes the document itself.
    ''' </summary>
    Private Sub ts_Save_Click(sender As Object, e As EventArgs) Handles ts_Save.Click
        '保存文档
        m_LotDoc.SaveToXml()
    End Sub

    ''' <summary>
    ''' The menu entries forward to the toolbar handlers with EventArgs.Empty, since those handlers
    ''' ignore their arguments.
    ''' </summary>
    Private Sub 新建ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 新建ToolStripMenuItem.Click
        ts_New_Click(sender, EventArgs.Empty)
    End Sub

    Private Sub 打开ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 打开ToolStripMenuItem1.Click
        ts_Open_Click(sender, EventArgs.Empty)
    End Sub

    Private Sub 保存ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 保存StripMenuItem2.Click
        ts_Save_Click(sender, EventArgs.Empty)
    End Sub

    Private Sub 关闭ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 关闭ToolStripMenuItem.Click
        '关闭
        Me.main.Controls.Clear()
        ' The controls in main are cleared first; RefreshMenuBtns then reflects whatever function
        ' list CloseLotXml leaves behind.
        m_LotDoc.CloseLotXml()
        Me.Text = "Ixdeto"

        RefreshMenuBtns()
    End Sub

    Private Sub 执行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 执行ToolStripMenuItem.Click
        btn_Exec_Click(sender, EventArgs.Empty)
    End Sub

    Private Sub 重新解析ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 重新解析ToolStripMenuItem.Click
        btn_Pharse_Click(sender, EventArgs.Empty)
    End Sub

    Private Sub 生成VBAToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 生成VBAToolStripMenuItem.Click
        btn_VBA_Click(sender, EventArgs.Empty)
    End Sub

    Private Sub 例子1ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 例子1ToolStripMenuItem.Click
        ' Errors, such as a missing sample file, are skipped instead of shown.
        On Error Resume Next
        Dim path As String = AppDomain.CurrentDomain.BaseDirectory & "\\Samples\\sample1.lot"

        m_LotDoc.SetLotXmlPath(path)
        ReloadLotXml("")
    End Sub

    Private Sub 例子2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 例子2ToolStripMenuItem.Click
        On Error Resume Next
        Dim path As String = AppDomain.CurrentDomain.BaseDirectory & "\\Samples\\sample2.lot"

        m_LotDoc.SetLotXmlPath(path)
        ReloadLotXml("")
    End Sub

    Private Sub 查看帮助文档ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 查看帮助文档ToolStripMenuItem.Click
        On Error Resume Next

        Dim path As String = AppDomain.CurrentDomain.BaseDirectory & "\\Help\\Help.html"
        ' Process.Start opens the HTML file with the shell's default handler; a failure is skipped
        ' because of On Error Resume Next.
        System.Diagnostics.Process.Start(path)
    End Sub

    Private Sub 关于方方格子ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 关于方方格子ToolStripMenuItem.Click
        About.Show()
    End Sub


    ''' <summary>
    ''' Each row pairs a category caption with its panel. The caption must equal a grammar item's
    ''' m_BigTypeCn for that item to appear in the panel.
    ''' </summary>
    Public Function ShowLableCtls()
        Dim lst(,) As Object = {
            {"框架", Me.fl_frm},
            {"操作", Me.fl_op},
            {"对象", Me.fl_object},
            {"特殊对象", Me.fl_speicalObject},
            {"遍历对象", Me.fl_foreachObject},
            {"属性", Me.fl_attr},
            {"运算", Me.fl_cal}
            }

        ' On a 2-D array UBound gives the first dimension, so the loop runs over the 7 rows.
        For i = 0 To UBound(lst)
            ' Each panel is rebuilt from scratch, so calling this after changing bShow flags is
            ' how the palette redraws.
            SetFL(CStr(lst(i, 0)), lst(i, 1))
        Next


        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds one panel: clears it, adds the caption label, then adds an HLabel for each grammar
    ''' item in this category whose bShow is True, in dictionary enumeration order.
    ''' </summary>
    Public Function SetFL(BigTypeCn As String, flayout As FlowLayoutPanel)
        Dim GrmItem As GrmItem
        flayout.BackColor = Color.Wheat

        flayout.Controls.Clear()

        Dim lbl As New Label
        lbl.Text = BigTypeCn
        lbl.Margin = New Padding(2, 4, 2, 0)
        flayout.Controls.Add(lbl)

        For Each kvp As KeyValuePair(Of String, GrmItem) In Me.m_LotDoc.m_GrmDic
            GrmItem = kvp.Value
            If GrmItem.m_BigTypeCn = BigTypeCn AndAlso
                GrmItem.bShow Then

                Dim Lbl1 As New HLabel
                Lbl1.Text = GrmItem.m_Title
                Lbl1.Width = 122
                ' Tag holds m_Name, which GrmBtn_MouseClick later uses as the key into m_GrmDic,
                ' so the name must equal the dictionary key.
                Lbl1.Tag = GrmItem.m_Name
                ' The tooltip shows the item's type, converted by Grammar.StringToUserTip,
                ' followed by its hint text.
                Me.ToolTip1.SetToolTip(Lbl1, Grammar.StringToUserTip(GrmItem.m_Type) & "类型" & vbCrLf & "提示:" & GrmItem.m_ToolTip)

                AddHandler Lbl1.MouseClick, AddressOf GrmBtn_MouseClick
                flayout.Controls.Add(Lbl1)
            End If
        Next

        ' The height allows 32 pixels per child. For example, the caption plus three visible items
        ' gives 4 × 32 = 128.
        flayout.Height = flayout.Controls.Count * 32
        Return Nothing

    End Function

    ''' <summary>
    ''' 重新加载Lot文件时，由用户添加的空行会丢失
    ''' </summary>
    Public Function ReloadLotXml(ByVal selectID As String)

        ' The steps run in order: the format check, loading the XML, creating controls, clearing
        ' main, showing the new controls, restoring or clearing the focus, updating the menus and
        ' running the checks. It returns 0 when the file is rejected and Nothing otherwise.
        If Me.m_LotDoc.isLegalFormat() = False Then
            MsgBox("未能识别本文件格式！")
            Return 0
        End If

        m_LotDoc.LoadLotXml()

        Me.Text = System.IO.Path.GetFileName(m_LotDoc.m_LotXmlFilePath) & " - Ixdeto"
        m_LotDoc.CreateAllCtls(0)


        ' main is emptied before ShowAllCtls so that controls from the previous load do not remain
        ' beside the new ones.
        Me.main.Controls.Clear()
        m_LotDoc.ShowAllCtls()

        ' A non-empty selectID re-highlights that element after the reload. m_SelectID is not
        ' changed in that branch; only an empty selectID clears it.
        If selectID.Trim.Length > 0 Then
            '‘保存前获得的焦点
            SetUserFocus(selectID, True)
        Else
            m_SelectID = ""
        End If

        RefreshMenuBtns()

        ' The result is ignored here; the call is made only to refill the problem list for the
        ' newly loaded document.
        DoCheckAll()

        Return Nothing
    End Function

    ''' <summary>
    ''' Holds the ID last chosen through SetNewFocus or a palette click; "" means nothing is
    ''' selected. SetNewFocus uses it to decide which highlight to remove.
    ''' </summary>
    Private m_SelectID As String = ""   '当前的选择操作的ID
    ''' <summary>
    ''' Holds the HText the palette was last enabled for. HText_Leave clears it, and
    ''' GrmBtn_MouseClick does nothing while it is Nothing.
    ''' </summary>
    Private m_SelectControl As Control = Nothing

    Public m_LotDoc As LotDoc = Nothing

    ''' <summary>
    ''' The type check compares full names exactly, so only an HCombo itself passes, not a subclass.
    ''' The chosen text is written into the document under the combo's ID.
    ''' </summary>
    Public Sub HCombo_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim s = sender.GetType.FullName
        If s <> GetType(HCombo).FullName Then Exit Sub

        Dim ht As HCombo = sender

        Me.TxtStat.Text = "修改多选项 "
        m_LotDoc.FunList_ChangeComboValue(ht.m_ID, ht.Text)
    End Sub

    ''' <summary>
    ''' Only an editable object in Replace mode writes its text back to the document; Add slots and
    ''' info text change nothing in the model.
    ''' </summary>
    Public Sub HText_TextChanged(sender As Object, e As EventArgs)
        Dim s = sender.GetType.FullName
        Dim outv As Boolean = False
        If s <> GetType(HText).FullName Then Exit Sub

        Dim ht As HText = sender

        Me.TxtStat.Text = "修改值:" & ht.m_ID


        If ht.m_IsInfo Then Exit Sub
        Dim NewInput As String = ht.Text

        '如果是Info或者Function，文本不允许编辑，但是不会触发TEXTCHANGED事件
        Select Case ht.m_Type
            Case "Object"
                Select Case ht.m_Action
                    Case HText_Action.Add
                    Case HText_Action.Replace
                        outv = m_LotDoc.FunList_ChangeObjectValue(ht.m_ID, NewInput)
                End Select
        End Select

        ' When the document accepted the value, the box is resized through AutoWidth2 with 40 as
        ' its argument and the status confirms the change.
        If outv Then
            ht.AutoWidth2(40)
            Me.TxtStat.Text = "值已修改. "
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns False and hides every palette item when the box does not have focus. Otherwise it
    ''' records the box as the edit target and filters the palette for it; info text gets an empty
    ''' palette.
    ''' </summary>
    Public Function ShowGrmLables(ht As HText)
        If ht.Focused = False Then
            DisableBtns()
            Return False
        End If

        m_SelectControl = ht

        If ht.m_IsInfo = False Then
            EnableBtns(ht)
        Else
            DisableBtns()
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Only a single left click counts. The status line is built from the action and the type; for
    ''' example, Replace on an Object shows the replace prefix followed by the object hint.
    ''' </summary>
    Public Sub HText_MouseClick(sender As Object, e As MouseEventArgs)
        On Error Resume Next

        ' Or evaluates both sides; either a non-left button or a click count other than one ends
        ' the handler.
        If e.Button <> MouseButtons.Left Or e.Clicks <> 1 Then Exit Sub

        Dim s = sender.GetType.FullName
        If s <> GetType(HText).FullName Then Exit Sub

        Dim ht As HText = sender
        Dim status As String = ""

        If ht.m_IsInfo Then
            status = "您当前选中的是普通文本。"
        Else
            Select Case ht.m_Action
                Case HText_Action.Add
                    status = "您可以添加"
                Case HText_Action.Replace
                    status = "您可以替换"
            End Select

            Select Case ht.m_Type
                Case "Function"
                    status = status & "函数"
                Case "Object"
                    status = status & "对象, 白色背景的对象可直接编辑"
                Case "Attr"
                    status = status & "属性"
            End Select
        End If

        Me.TxtStat.Text = status

        ' Clicking the already selected ID or an Add slot keeps the current highlight and only
        ' updates the palette. Any other click first moves the highlight through SetNewFocus.
        If Me.m_SelectID = ht.m_ID Or ht.m_Action = HText_Action.Add Then
            ShowGrmLables(ht)
            Exit Sub
        Else
            SetNewFocus(ht.m_ID)
            ShowGrmLables(ht)
        End If

    End Sub

    Public Sub HText_Enter(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Forgets the edit target when a text box loses focus, so palette clicks after that do
    ''' nothing.
    ''' </summary>
    Public Sub HText_Leave(sender As Object, e As EventArgs)
        Dim s = sender.GetType.FullName
        If s <> GetType(HText).FullName Then Exit Sub

        m_SelectControl = Nothing
    End Sub

    ''' <summary>
    ''' Gets the value for a new object into ret. The m_Strs marker "[Gen]" means the value must
    ''' come from the user, chosen by m_Type; any other m_Strs is itself the fixed value. It returns
    ''' True when ret holds a value.
    ''' </summary>
    Public Function Object_GetUserInput(grmItem As GrmItem, ByRef ret As String) As Boolean
        Dim outb As Boolean = False

        If grmItem Is Nothing Then
            Return ""
        End If

        If grmItem.m_Strs = "[Gen]" Then
            Select Case grmItem.m_Type
                ' Range input goes through Excel's own InputBox with Type 8, which returns a Range
                ' object; the form is minimised meanwhile so the workbook is reachable.
                Case "Range"

                    If OpExcel.Instance.isExcelConnected = False Then
                        Me.TxtStat.Text = "Excel未启动！"
                        Return False
                    End If

                    Me.WindowState = FormWindowState.Minimized

                    ' From here to the end of the procedure, runtime errors are skipped. A
                    ' cancelled Excel InputBox gives back False rather than a Range, so the
                    ' assignment fails and range stays Nothing.
                    On Error Resume Next

                    '选择了单元格类型，on error resume next
                    OpExcel.Instance.GetXlApp.Visible = True
                    Dim range As Microsoft.Office.Interop.Excel.Range
                    range = OpExcel.Instance.GetXlApp.InputBox("请选择单元格区域", "选择单元格", , , , , , 8)

                    Dim sheetname As String

                    ' The window is restored before the result is tested, so it comes back after a
                    ' cancel as well.
                    Me.WindowState = FormWindowState.Normal
                    If range Is Nothing Then
                        Return False
                    End If

                    sheetname = range.Worksheet.Name

                    ' Dollar signs are stripped and the sheet is prefixed. For example, $A$1:$B$3
                    ' on sheet Sheet1 becomes Sheet1!A1:B3.
                    Dim rtnstr As String = sheetname & "!" & range.Address.Replace("$", "")
                    ret = rtnstr
                    outb = True
                Case "Color"
                    Dim colordlg = New ColorDialog
                    If colordlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                        Return False
                    Else
                        Dim cl As Color = colordlg.Color

                        ' The colour is stored as VBA text. For example, pure red becomes
                        ' RGB(255,0,0).
                        ret = "RGB(" & cl.R & "," & cl.G & "," & cl.B & ")"
                        outb = True
                    End If
                ' String and Number take the InputBox text as it is. A cancelled box gives an
                ' empty string, which is still returned with True.
                Case "String"
                    Dim ContentInput As String = InputBox("请输入文本，长度不限。无需加双引号" & vbCrLf & "例如：测试、产品01", "输入文本")
                    ret = ContentInput
                    outb = True
                Case "Number"
                    Dim NoInput As String = InputBox("请输入数字，类型不限。可以为小数、整数、负数等等。" & vbCrLf & "例如：12、0.45、-4.1", "输入数字")

                    ret = NoInput
                    outb = True
                Case Else
                    '除了上述类型，还有[Variant]类型
                    Dim finput As String = InputBox("请输入" & grmItem.m_Title, "新" & grmItem.m_Title)
                    ret = finput
                    outb = True
            End Select

        Else
            ' Without the marker, the grammar item carries its literal value and no prompt is
            ' shown.
            ret = grmItem.m_Strs
            outb = True
        End If

        Return outb
    End Function

    ''' <summary>
    ''' 点击按钮FL按钮，将NAME值添加到对象中去。 NAME均为真实含义的值，不能用于生成VBA
    ''' </summary>
    Public Sub GrmBtn_MouseClick(sender As Object, e As MouseEventArgs)
        ' Applies a palette label to the selected text box. The grammar item is found by the
        ' label's Tag, then the document operation is chosen from the box's type and action: Add
        ' for functions and attributes, Add or Replace for objects.
        If e.Button <> MouseButtons.Left Or e.Clicks <> 1 Then Exit Sub
        Dim s = sender.GetType.FullName
        If s <> GetType(HLabel).FullName Then Exit Sub

        ' The target must still be an HText; it is set by ShowGrmLables and cleared when the box
        ' loses focus.
        If m_SelectControl Is Nothing Then Exit Sub
        If m_SelectControl.GetType.FullName <> GetType(HText).FullName Then Exit Sub

        Dim HtmlLabel As HLabel = sender
        Dim grmItem As GrmItem = m_LotDoc.m_GrmDic(HtmlLabel.Tag)
        Me.TxtStat.Text = grmItem.m_Name

        Dim ht As HText = m_SelectControl
        Me.TxtStat.Text = "当前选中ID:" & ht.m_ID

        ' Info text is never a valid target, so the click is ignored.
        If ht.m_IsInfo Then Exit Sub

        '对于变量，如果原来已经有值了，我们如何处理?

        Dim CurSelID As String = ht.m_ID

        Dim rtBool As Boolean = False

        '先完成传入userInput参数的处理
        Select Case ht.m_Type
            Case "Function"
                Select Case ht.m_Action
                    Case HText_Action.Add
                        rtBool = m_LotDoc.FunList_AddFunction(ht, ht.m_ID, grmItem)
                End Select
            Case "Object"
                Dim ContentInput As String = ""
                Select Case ht.m_Action
                    Case HText_Action.Add
                        If Object_GetUserInput(grmItem, ContentInput) = False Then Exit Sub
                        rtBool = m_LotDoc.FunList_AddObject(ht, ht.m_ID, grmItem, ContentInput)
                    Case HText_Action.Replace
                        If Object_GetUserInput(grmItem, ContentInput) = False Then Exit Sub
                        rtBool = m_LotDoc.FunList_ReplaceObject(ht, ht.m_ID, grmItem, ContentInput)
                End Select

            Case "Attr"
                Select Case ht.m_Action
                    Case HText_Action.Add
                        rtBool = m_LotDoc.FunList_AddAttr(ht, ht.m_ID, grmItem)
                End Select
        End Select

        ' On success the order matters: DoLimits updates the function's dependent set lists,
        ' DoCheckAll rescans the whole document, and then the edited ID is highlighted and
        ' remembered as the current selection.
        If rtBool Then
            '更新此Function限制的函数

            DoLimits(CurSelID)
            DoCheckAll()
            SetUserFocus(CurSelID, True)

            Me.m_SelectID = CurSelID
        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' 点击MiniButton
    ''' </summary>
    Public Sub HMiniBtn_MouseClick(sender As Object, e As MouseEventArgs)
        ' Errors are skipped throughout. The ID is kept so the related parent can be found, and
        ' each deletion needs an OK/Cancel confirmation.
        On Error Resume Next
        If e.Button <> MouseButtons.Left Or e.Clicks <> 1 Then Exit Sub

        If sender.GetType.FullName <> GetType(HMiniButton).FullName Then Exit Sub

        Dim httn As HMiniButton = sender
        Dim CurSelID As String = httn.m_ID  '此控件的ID，在删除后选中
        ' Deleting a function does not re-run DoLimits or DoCheckAll; deleting an attribute does
        ' both.
        Select Case httn.m_Type
            Case "Function"
                If MsgBox("是否删除本函数", MsgBoxStyle.OkCancel, "删除确认") = vbCancel Then Exit Sub
                m_LotDoc.FunList_DeleteFunction(httn.m_ID)
            Case "Attr"
                Dim pid As String = ""
                ' The owning var ID is resolved before FunList_DeleteAttr runs, while the item is
                ' still in the document. For parents of type ShowFunction or ShowObjectAttr, pid
                ' stays "", and DoLimits("") then returns False without doing anything.
                Dim myitem = Me.m_LotDoc.GetItem_ByID(CurSelID)
                If myitem IsNot Nothing Then
                    If myitem.parent IsNot Nothing Then
                        Select Case myitem.parent.GetType.FullName
                            Case GetType(ShowFunction).FullName
                            Case GetType(ShowFunctionItem).FullName
                                Dim fitem As ShowFunctionItem = myitem.parent
                                pid = fitem.m_VarID
                            Case GetType(ShowObjectAttr).FullName
                            Case GetType(ShowObjectAttrItem).FullName
                                Dim aitem As ShowObjectAttrItem = myitem.parent
                                pid = aitem.m_VarID
                        End Select
                    End If
                End If

                If MsgBox("是否删除本属性", MsgBoxStyle.OkCancel, "删除确认") = vbCancel Then Exit Sub
                m_LotDoc.FunList_DeleteAttr(httn.m_ID)

                ' Limits are recomputed for the variable that lost the attribute, then the whole
                ' document is re-checked.
                DoLimits(pid)
                DoCheckAll()
        End Select

    End Sub


    ''' <summary>
    ''' 置于添加节点库中的值
    ''' </summary>
    Public Function EnableBtns(ht As HText)
        ' Chooses the palette filter for a text box. Functions and attributes are filtered only
        ' for Add slots; objects are filtered for both Add and Replace. Any other combination
        ' leaves the palette as it was.
        If ht Is Nothing Then Return False

        Dim Obstring As String
        Select Case ht.m_Type
            Case "Function"
                Select Case ht.m_Action
                    Case HText_Action.Add
                        Me.EnableBtns_Fun(ht)
                End Select
            Case "Object"
                Obstring = ""
                Select Case ht.m_Action
                    Case HText_Action.Add
                        Me.EnableBtns_Object(ht)
                    Case HText_Action.Replace
                        Me.EnableBtns_Object(ht)
                End Select
            Case "Attr"
                Select Case ht.m_Action
                    Case HText_Action.Add
                        Me.EnableBtns_Attr(ht)
                End Select
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Clears every item's bShow and redraws, which leaves only the category captions in the
    ''' panels.
    ''' </summary>
    Public Function DisableBtns()
        Dim grmItem As GrmItem
        For Each kvp In Me.m_LotDoc.m_GrmDic
            grmItem = kvp.Value
            grmItem.bShow = False
        Next

        ShowLableCtls()
        Return Nothing
    End Function

    ''' <summary>
    ''' Shows exactly the grammar items whose m_Type is "Function" and hides all others.
    ''' </summary>
    Public Function EnableBtns_Fun(ht As HText)
        If ht Is Nothing Then Return False

        Dim grmItem As GrmItem

        For Each kvp In Me.m_LotDoc.m_GrmDic
            grmItem = kvp.Value
            If grmItem.m_Type = "Function" Then
                grmItem.bShow = True
            Else
                grmItem.bShow = False
            End If
        Next

        ShowLableCtls()
        Return Nothing
    End Function

    ''' <summary>
    ''' Filters by what the variable accepts. A base set is chosen first, then the Dynamic and
    ''' Limits passes can only hide more items, and ShowLableCtls redraws last. For Function and
    ''' Set, flags and panels are left untouched.
    ''' </summary>
    Public Function EnableBtns_Object(ht As HText)
        If ht Is Nothing Then Return False

        Dim grmItem As GrmItem


        '暂时不考虑可变参数的情况

        Select Case ht.m_VarGrm.m_AcceptType
            Case "Function"

            Case "Set"

            Case "Object"
                ' With no accept list, every item whose m_BigType is "Object" is offered.
                If ht.m_VarGrm.m_Accepts Is Nothing Then
                    For Each kvp In Me.m_LotDoc.m_GrmDic
                        grmItem = kvp.Value
                        If grmItem.m_BigType = "Object" Then
                            grmItem.bShow = True
                        Else
                            grmItem.bShow = False
                        End If
                    Next

                    EnableBtns_Object_Dynamic(ht.m_ID)
                    EnableBtns_Object_Limits(ht)
                    ShowLableCtls()

                ElseIf ht.m_VarGrm.m_Accepts IsNot Nothing Then
                    ' With an accept list, an object item is shown when its name or its category
                    ' caption is in the list.
                    For Each kvp In Me.m_LotDoc.m_GrmDic
                        grmItem = kvp.Value
                        If grmItem.m_BigType = "Object" Then
                            If ht.m_VarGrm.m_Accepts.Contains(grmItem.m_Name) Or
                                ht.m_VarGrm.m_Accepts.Contains(grmItem.m_BigTypeCn) Then

                                grmItem.bShow = True
                            Else
                                grmItem.bShow = False
                            End If
                        Else
                            grmItem.bShow = False
                        End If
                    Next

                    EnableBtns_Object_Dynamic(ht.m_ID)
                    EnableBtns_Object_Limits(ht)
                    ShowLableCtls()
                End If

            ' Other accept types such as "Number" show the object items whose m_Type equals that
            ' type exactly.
            Case Else
                For Each kvp In Me.m_LotDoc.m_GrmDic
                    grmItem = kvp.Value
                    If grmItem.m_BigType = "Object" And grmItem.m_Type = ht.m_VarGrm.m_AcceptType Then
                        grmItem.bShow = True
                    Else
                        grmItem.bShow = False
                    End If
                Next

                EnableBtns_Object_Dynamic(ht.m_ID)
                EnableBtns_Object_Limits(ht)
                ShowLableCtls()
        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' 动态加载对象列表， 传进入的对象继承上级的所有对象 或者 自己本身的对象值
    ''' </summary>
    Public Function EnableBtns_Object_Dynamic(CurID As String)
        ' Hides only items marked bDynamic. Each is kept visible only when the number that
        ' GetOrderNum takes from its name appears in the list that SearchTravelID collects for
        ' CurID; items that are not dynamic are left as they are.
        Dim the_list As New List(Of String)

        m_LotDoc.SearchTravelID(the_list, CurID)


        Dim grmItem As GrmItem
        For Each kvp In Me.m_LotDoc.m_GrmDic
            grmItem = kvp.Value
            If grmItem.bDynamic Then
                Dim norder As String = DealForEachVars.GetOrderNum(grmItem.m_Name)
                If the_list.Contains(norder) = False Then
                    grmItem.bShow = False
                End If
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' An attribute is shown when its m_MainBodyTypes contains the main-body type of the box; items
    ''' without that list are hidden. The two passes below can only hide more before the redraw.
    ''' </summary>
    Public Function EnableBtns_Attr(ht As HText)
        If ht Is Nothing Then Return False

        Dim MainBodyType As String = ht.m_AttrMainBodyType
        Dim grmItem As GrmItem
        For Each kvp In Me.m_LotDoc.m_GrmDic
            grmItem = kvp.Value
            If grmItem.m_MainBodyTypes IsNot Nothing Then
                If grmItem.m_MainBodyTypes.Contains(MainBodyType) Then
                    grmItem.bShow = True
                Else
                    grmItem.bShow = False
                End If
            Else
                grmItem.bShow = False
            End If
        Next

        EnableBtns_Attr_DefaultRule(ht)
        EnableBtns_Attr_LimitAttrs(ht)
        ShowLableCtls()

        Return Nothing
    End Function

    ''' <summary>
    ''' Hides attributes whose type does not fit the accept type of the variable. The table maps an
    ''' accept type to a comma-separated list of allowed attribute types.
    ''' </summary>
    Public Function EnableBtns_Attr_DefaultRule(ht As HText)
        If ht Is Nothing Then Return False

        Dim AcceptType As String
        Dim stra_match As String
        Dim LstGrmItem As GrmItem
        Dim kvp As KeyValuePair(Of String, GrmItem)

        ' VB bounds are inclusive, so arr2(5, 1) has 6 rows and 2 columns.
        Dim arr2(5, 1) As String
        arr2(0, 0) = "Range"
        arr2(0, 1) = "Range"

        arr2(1, 0) = "Object"
        arr2(1, 1) = "Object,Range,Variant,String,Number,Color,Express"

        arr2(2, 0) = "String"
        arr2(2, 1) = "Range,Variant,String"

        arr2(3, 0) = "Number"
        arr2(3, 1) = "Range,Variant,Number"

        arr2(4, 0) = "Color"
        arr2(4, 1) = "Range,Color"

        arr2(5, 0) = "Express"
        arr2(5, 1) = "Express"

        If ht.m_VarGrm Is Nothing Then Return False
        AcceptType = ht.m_VarGrm.m_AcceptType


        stra_match = ""
        ' If the accept type is not in the table, stra_match stays "", and every attribute with a
        ' non-empty m_Type is hidden.
        For i = 0 To UBound(arr2)
            If arr2(i, 0) = AcceptType Then
                stra_match = arr2(i, 1)
            End If
        Next

        For Each kvp In Me.m_LotDoc.m_GrmDic
            LstGrmItem = kvp.Value

            If LstGrmItem.m_BigType = "Attr" Then
                ' This is a substring test. For example, with the accept type "String" the list is
                ' "Range,Variant,String": an attribute of type "Number" gives -1 and is hidden,
                ' while one of type "Range" stays.
                If stra_match.IndexOf(LstGrmItem.m_Type) < 0 Then
                    LstGrmItem.bShow = False
                End If
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' 按照函数中变量的属性限制，隐藏不允许的属性
    ''' </summary>
    Public Function EnableBtns_Attr_LimitAttrs(ht As HText)
        ' Uses the first limit whose tarName equals this variable's name; attributes not listed in
        ' that limit are hidden. Without such a limit, nothing changes.
        If ht Is Nothing Then Return False

        If ht.m_VarGrm Is Nothing Then Return False
        If ht.m_GrmItem Is Nothing Then Return False
        If ht.m_GrmItem.m_LimitAttrs Is Nothing Then Return False

        Dim limitAttr As GrmLimitAttr = Nothing
        For Each lmtAttr As GrmLimitAttr In ht.m_GrmItem.m_LimitAttrs
            If lmtAttr.tarName = ht.m_VarGrm.m_Name Then
                limitAttr = lmtAttr
                Exit For
            End If
        Next

        If limitAttr Is Nothing Then Return False

        Dim grmItem As GrmItem
        For Each kvp In Me.m_LotDoc.m_GrmDic
            grmItem = kvp.Value
            If grmItem.m_BigType = "Attr" Then
                If Not limitAttr.attrs.Contains(grmItem.m_Name) Then
                    grmItem.bShow = False
                End If
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' 根据ID取得所属的函数或对象属性
    ''' </summary>
    Private Function GetParent_Fun_Object_Attr(id As String) As Object
        ' Maps an ID to the element that owns it. A function maps to itself, a function item to
        ' its function, an object or attribute to its parent's parent, and an attribute item to
        ' its attribute. Errors and unknown types yield Nothing.
        On Error Resume Next

        If id.Trim.Length = 0 Then Return Nothing

        Dim item As Object = Me.m_LotDoc.GetItem_ByID(id)
        If item Is Nothing Then Return Nothing

        Dim parentItem As Object = Nothing
        Dim fitem As ShowFunctionItem
        Dim shAttr As ShowObjectAttr
        Dim aitem As ShowObjectAttrItem
        Select Case item.GetType.FullName
            Case GetType(ShowFunction).FullName
                parentItem = item
            Case GetType(ShowFunctionItem).FullName
                fitem = item
                parentItem = fitem.parent
            Case GetType(ShowObjectAttr).FullName
                shAttr = item
                parentItem = shAttr.parent.parent
            Case GetType(ShowObjectAttrItem).FullName
                aitem = item
                parentItem = aitem.parent
        End Select

        Return parentItem
    End Function

    ''' <summary>
    ''' Same mapping as GetParent_Fun_Object_Attr, except that a ShowObjectAttr maps to itself
    ''' rather than to its parent's parent.
    ''' </summary>
    Private Function Get_Fun_Object_Attr(id As String) As Object
        On Error Resume Next

        If id.Trim.Length = 0 Then Return Nothing

        Dim item As Object = Me.m_LotDoc.GetItem_ByID(id)
        If item Is Nothing Then Return Nothing

        Dim parentItem As Object = Nothing
        Dim fitem As ShowFunctionItem
        Dim shAttr As ShowObjectAttr
        Dim aitem As ShowObjectAttrItem
        Select Case item.GetType.FullName
            Case GetType(ShowFunction).FullName
                parentItem = item
            Case GetType(ShowFunctionItem).FullName
                fitem = item
                parentItem = fitem.parent
            Case GetType(ShowObjectAttr).FullName
                shAttr = item
                parentItem = shAttr
            Case GetType(ShowObjectAttrItem).FullName
                aitem = item
                parentItem = aitem.parent
        End Select

        Return parentItem
    End Function

    ''' <summary>
    ''' 检查名字和类型是否对应 
    ''' </summary>
    Private Function isMatchAllItem(parentItem As Object, lmt As GrmLimitVar) As Boolean
        ' The two lists are read in parallel: for each i, the variable named baseNames(i) must
        ' exist in parentItem, must have a varList, and the last entry of that list must have the
        ' type baseTypes(i). All must hold. An error is logged through PR, and Return Nothing then
        ' converts to False.
        On Error GoTo EMatch_Err

        If parentItem Is Nothing Then Return False

        Dim strName As String
        Dim strType As String
        Dim ShItem As ShowObjectAttr
        Dim vl As Object
        For i As Integer = 0 To lmt.baseNames.Count - 1
            strName = lmt.baseNames(i)
            strType = lmt.baseTypes(i)

            '------------------------指定父节点的 Name 和 Type必须相对应-----------------------
            '对象动态，不能完全遍历
            vl = parentItem.GetVarByName(strName)
            If vl Is Nothing Then Return False
            If vl.varList Is Nothing Then Return False

            '判断第 i-1项的值
            ShItem = vl.varList.Item(vl.varList.Count - 1)

            ' For example, with baseTypes(0) = "Number", the check fails when the last value in
            ' the named variable is a String.
            If strType <> Grammar.GrmITypeToString(ShItem.m_DataType) Then Return False
        Next

        Return True

EMatch_Err:
        BackupSheet.PR(Err.Description)
        Return Nothing
    End Function

    ''' <summary>
    ''' 对函数的子项目，或者函数设置限制数值 
    ''' </summary>
    Public Function EnableBtns_Object_Limits(ht As HText)

        ' Narrows the palette for the selected variable. For each limit targeting this variable
        ' whose conditions hold on the owning element, items that are visible but not in
        ' rule.m_Accepts, by name or by category caption, are hidden.
        If ht Is Nothing Then Return False

        If ht.m_VarGrm Is Nothing Then Return False
        If ht.m_GrmItem Is Nothing Then Return False
        If ht.m_GrmItem.m_Limits Is Nothing Then Return False
        '------------指定父节点限制--------------

        Dim parentItem As Object = GetParent_Fun_Object_Attr(ht.m_ID)
        If parentItem Is Nothing Then Return False

        For Each lmt As GrmLimitVar In ht.m_GrmItem.m_Limits
            If lmt.tarName = ht.m_VarGrm.m_Name Then
                '找到相关的限制
                '特定名字的变量才有限制，比如 设置XX为YY，XX底下可以接受字符串  XX.Value才需要设定限制

                If isMatchAllItem(parentItem, lmt) Then
                    Dim grmItem As GrmItem
                    '判断是否满足限制条件
                    '暂时支持，如果位置0是Object，Attr相同的方法

                    '第0项的Attr
                    For Each kvp In Me.m_LotDoc.m_GrmDic
                        grmItem = kvp.Value
                        ' Only items that are still visible are tested, so this pass never brings
                        ' back an item hidden by an earlier filter.
                        If grmItem.bShow = True Then
                            If Not (lmt.rule.m_Accepts.Contains(grmItem.m_Name) Or
                                    lmt.rule.m_Accepts.Contains(grmItem.m_BigTypeCn)) Then
                                grmItem.bShow = False
                            End If
                        End If
                    Next
                End If
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' 当某个函数中某个变量发生改变后，把此函数第一个变量及其限制，完成限制后才能调用
    ''' </summary>
    Public Function DoLimits(id As String)
        ' For the element owning id, each limit of its grammar item whose conditions match
        ' rewrites the choices of a Set-type target variable and blanks its combo box. A target
        ' that cannot be found ends the whole call with False, skipping later limits; errors are
        ' logged and return Nothing, which is False.
        On Error GoTo dolit_Err

        Dim parentItem As Object = GetParent_Fun_Object_Attr(id)
        If parentItem Is Nothing Then Return False

        ' The owning element's m_Name is the key of its grammar entry; an element without an entry
        ' has no limits.
        If m_LotDoc.m_GrmDic.ContainsKey(parentItem.m_Name) = False Then Return False

        Dim grmItem As GrmItem = m_LotDoc.m_GrmDic(parentItem.m_Name)
        If grmItem.m_Limits Is Nothing Then Return False


        For Each lmt As GrmLimitVar In grmItem.m_Limits
            If isMatchAllItem(parentItem, lmt) Then
                Dim vl As Object
                vl = parentItem.GetVarByName(lmt.tarName)

                If vl Is Nothing Then Return False
                If vl.m_VarType = GrmIType.tSet Then
                    '指向Function的
                    vl.SetText = ""
                    ' The old choices are cleared before the rule's accepted names are added, so
                    ' the list holds exactly rule.m_Accepts.
                    vl.setList.clear()

                    ' 加载新值
                    For Each strGrm As String In lmt.rule.m_Accepts
                        vl.setList.add(strGrm)
                    Next

                    ' Only an HCombo control is refreshed; its text is cleared so a choice from
                    ' the old list does not remain on screen.
                    If vl.ctl.GetType.FullName = GetType(HCombo).FullName Then
                        Dim hcmb As HCombo = vl.ctl
                        hcmb.AddList(vl.setList)
                        hcmb.Text = ""
                    End If

                End If
            End If
        Next

        Return True
dolit_Err:
        BackupSheet.PR(Err.Description)
        Return Nothing
    End Function

    ''' <summary>
    ''' 检查名字和类型是否对应 
    ''' </summary>
    Private Function isMatchAllItem(parentItem As Object, ck As GrmCheck) As Boolean
        ' The same algorithm as the GrmLimitVar overload, applied to ckNames and ckTypes; the
        ' parameter type decides which overload runs.
        On Error GoTo EMatch_Err_chk

        If parentItem Is Nothing Then Return False

        Dim strName As String
        Dim strType As String
        Dim ShItem As ShowObjectAttr
        Dim vl As Object
        For i As Integer = 0 To ck.ckNames.Count - 1
            strName = ck.ckNames(i)
            strType = ck.ckTypes(i)

            '------------------------Size of ck.names 必须比 FORMAT 的 baseNames要小-----------------------

            ',父节点的 Name 和 Type必须相对应
            '对象动态，不能完全遍历
            vl = parentItem.GetVarByName(strName)
            If vl Is Nothing Then Return False
            If vl.varList Is Nothing Then Return False

            '判断第 i-1项的值
            ShItem = vl.varList.Item(vl.varList.Count - 1)

            If strType <> Grammar.GrmITypeToString(ShItem.m_DataType) Then Return False
        Next

        Return True

EMatch_Err_chk:
        BackupSheet.PR(Err.Description)
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a usage hint for the three known function names and "" for any other name, so the
    ''' error text then ends after the line break.
    ''' </summary>
    Private Function GetErrVarHelp(name As String) As String
        Dim errmsg As String = ""
        Select Case name
            Case "遍历"
                errmsg = "遍历[目标]中的每一..。 其中[目标]只能是单元格类型。"
            Case "判断"
                errmsg = "如果[目标1] [是/..] [目标2]，那么..。 其中[目标1]和[目标2]的类型要一致，如同为数字，同为文本等"
            Case "设置"
                errmsg = "设置[目标1] 为 [目标2]。 其中[目标1]和[目标2]的类型要相同。 [目标1]不能为单元格类型，但可为单元格的值等。"
        End Select

        Return errmsg
    End Function


    ''' <summary>
    ''' 所有的Check都作统一处理 
    ''' </summary>
    Public Function DoCheckAll() As Boolean
        '把所有的Check都放在一起进行统一处理
        Dim dic As New Dictionary(Of String, String)
        ' Rebuilds the problem list from scratch. Messages are gathered by element ID, shown
        ' numbered with a count in the header, and True is returned only when nothing was found.
        ' For example, two problems give a header count of 2 and items numbered 1 and 2.
        CheckAll_Funlist(m_LotDoc.m_LotXmlFunList, dic)

        Me.ListView1.Items.Clear()

        Me.ListView1.Columns(0).Text = "提示 ( " & dic.Count & "条 )"

        Dim nNum As Integer = 0
        Dim Lvlt As ListViewItem
        For Each kvp As KeyValuePair(Of String, String) In dic
            nNum = nNum + 1
            ' The element ID is used as both the item key and the ImageKey;
            ' ListView1_SelectedIndexChanged reads the ImageKey back to move the focus.
            Lvlt = Me.ListView1.Items.Add(kvp.Key, nNum & ". " & kvp.Value, kvp.Key)
        Next

        If dic.Count > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Checks the whole document and returns True unless an exception occurs, whatever problems
    ''' were found.
    ''' </summary>
    Public Function DoCheckOne(id As String) As Boolean
        On Error GoTo ErrChkOne

        '实现Check One的功能。先实现Check All的功能
        DoCheckAll()

        Return True
ErrChkOne:
        BackupSheet.PR(Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' 检测某个对象的样式是否符合
    ''' </summary>
    ''' <param name="dic"> 格式为 ID, 错误值</param>
    Public Function DoCheckObject(parentItem As Object, ByRef dic As Dictionary(Of String, String)) As Boolean
        ' Type-checks one function or attribute element against its grammar's checks: at least one
        ' GrmCheck must match. ShowFunction falls through the empty Case into the check; function
        ' items and attribute items return False.
        On Error GoTo ChkObject_Err

        If parentItem Is Nothing Then Return False
        Dim shAttr As ShowObjectAttr
        Select Case parentItem.GetType.FullName
            Case GetType(ShowFunction).FullName
            Case GetType(ShowFunctionItem).FullName
                '这里不作检查，函数已经检查过了
                Return False
            Case GetType(ShowObjectAttr).FullName
                shAttr = parentItem
            Case GetType(ShowObjectAttrItem).FullName
                Return False
        End Select

        If m_LotDoc.m_GrmDic.ContainsKey(parentItem.m_Name) = False Then Return False

        Dim grmItem As GrmItem = m_LotDoc.m_GrmDic(parentItem.m_Name)
        If grmItem.m_Checks Is Nothing Then Return False

        Dim bSuit As Boolean = False

        For Each ck As GrmCheck In grmItem.m_Checks
            If isMatchAllItem(parentItem, ck) Then
                bSuit = True
                Exit For
            End If
        Next

        If bSuit = False Then

            Dim returnstring As String
            returnstring = parentItem.m_Name & " - 参数类型不匹配。" & vbCrLf & GetErrVarHelp(parentItem.m_Name)

            ' The first message recorded for an ID is kept, so an element appears at most once in
            ' the list.
            If dic.ContainsKey(parentItem.m_ID) = False Then dic.Add(parentItem.m_ID, returnstring)
        End If

        ' True means the checks ran, not that they passed; a mismatch is reported only through
        ' dic.
        Return True


ChkObject_Err:
        BackupSheet.PR(Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' 如果var不为Set，那么都不允许为空
    ''' </summary>
    Public Function IsVarNull(parentItem As Object, ByRef dic As Dictionary(Of String, String)) As Boolean
        ' Returns True and records a message when a required variable of the element has no value.
        ' Variables that accept Set or Function are not required.
        On Error GoTo IsVar_Err

        If parentItem Is Nothing Then Return False
        Dim shAttr As ShowObjectAttr
        Select Case parentItem.GetType.FullName
            Case GetType(ShowFunction).FullName
            Case GetType(ShowFunctionItem).FullName
                '这里不作检查，函数已经检查过了
                Return False
            Case GetType(ShowObjectAttr).FullName
                '如果是对象的Attr，那么不作处理
                '传入的是 函数.Object1.Attr1
                shAttr = parentItem
                ' Objects are values rather than containers of parameters, so they are never
                ' reported as incomplete.
                If shAttr.ObjectOrAttr = "Object" Then Return False
            Case GetType(ShowObjectAttrItem).FullName
                Return False
        End Select


        If m_LotDoc.m_GrmDic.ContainsKey(parentItem.m_Name) = False Then Return False

        Dim grmItem As GrmItem = m_LotDoc.m_GrmDic(parentItem.m_Name)
        If grmItem.m_Vars Is Nothing Then Return False

        Dim boutput As Boolean = False

        Dim vl As Object
        For Each gv As GrmVar In grmItem.m_Vars
            '===================GrmVar============================
            If gv.m_AcceptType = "Set" Or gv.m_AcceptType = "Function" Then
                'PASS 大部分主项和函数不用检查存在，除了[设置 XX 为 YY]的第一项，必须是一个设置限定
            Else
                ' A variable that cannot be found by name ends the check with False, so it is not
                ' reported as empty.
                vl = parentItem.GetVarByName(gv.m_Name)
                If vl Is Nothing Then Return False

                ' A Nothing varList means the slot was never filled; one empty variable is enough
                ' to flag the element.
                If vl.varList Is Nothing Then
                    boutput = True
                    Exit For
                End If
            End If
        Next

        If boutput = True Then
            Dim returnstring As String
            returnstring = parentItem.m_Name & " - 参数未填写完整。"

            If dic.ContainsKey(parentItem.m_ID) = False Then dic.Add(parentItem.m_ID, returnstring)
        End If

        Return boutput
IsVar_Err:
        BackupSheet.PR(Err.Description)
        Return boutput
    End Function

    Public Function CheckAll_Funlist(ByRef funList As List(Of ShowFunction), ByRef dic As Dictionary(Of String, String)) As Boolean
        ' Depth-first over the function tree. The type check runs only when every required
        ' variable is filled, so each element gets at most one kind of message. Nested function
        ' lists and variable lists of each item are searched in the same pass; the return value is
        ' always False.
        For Each fc As ShowFunction In funList
            If IsVarNull(fc, dic) = False Then
                DoCheckObject(fc, dic)
            End If

            For Each fci As ShowFunctionItem In fc.itemList
                If fci.funList IsNot Nothing Then
                    CheckAll_Funlist(fci.funList, dic)
                End If

                If fci.varList IsNot Nothing Then
                    CheckAll_Varlist(fci.varList, dic)
                End If
            Next
        Next

        Return False
    End Function

    ''' <summary>
    ''' Only attribute entries are checked; object entries are just descended into through their
    ''' items' variable lists.
    ''' </summary>
    Public Function CheckAll_Varlist(ByRef varList As List(Of ShowObjectAttr), ByRef dic As Dictionary(Of String, String)) As Boolean
        For Each Ob As ShowObjectAttr In varList
            If Ob.ObjectOrAttr = "Object" Then
            End If
            If Ob.ObjectOrAttr = "Attr" Then
                If IsVarNull(Ob, dic) = False Then
                    DoCheckObject(Ob, dic)
                End If
            End If

            If Ob.itemList Is Nothing Then
            Else
                For Each Ai As ShowObjectAttrItem In Ob.itemList
                    If Ai.varList IsNot Nothing Then
                        CheckAll_Varlist(Ai.varList, dic)
                    End If
                Next
            End If
        Next

        Return False
    End Function


    ''' <summary>
    ''' 取消之前的焦点，选择不同焦点
    ''' </summary>
    Public Function SetNewFocus(newID As String)
        '比较m_SelectID 和 新的ID所对应的parentID,决定是仅仅使原焦点取消，或者保持、再改变焦点
        Dim newfocusID As String

        ' Each ID is reduced to its group, the enclosing function or attribute, so that moving
        ' within a group keeps the group highlighted while moving to another group removes the old
        ' one.
        newfocusID = GetFocusParentID(newID)

        Dim curfocusID As String    '原来焦点, 改变焦点
        curfocusID = GetFocusParentID(m_SelectID)

        ' An empty m_SelectID means nothing was highlighted before, as after a load, so only the
        ' new group and the new element are highlighted.
        If m_SelectID = "" Then
            '加载WORD时产生，添加前一个空行
            If newID <> newfocusID Then
                SetUserFocus(newfocusID, True)
            End If
            SetUserFocus(newID, True)
        ElseIf newfocusID = curfocusID Then
            '取消上一次的焦点
            If m_SelectID <> curfocusID Then
                SetUserFocus(m_SelectID, False)
            End If

            If newID <> newfocusID Then
                SetUserFocus(newfocusID, True)
            End If

            SetUserFocus(newID, True)

        Else
            '转移，取消上一次的焦点
            SetUserFocus(m_SelectID, False)
            ' The old group is cleared separately unless the old selection was that group itself,
            ' which the line above has already cleared.
            If m_SelectID <> curfocusID Then
                SetUserFocus(curfocusID, False)
            End If

            If newID <> newfocusID Then
                SetUserFocus(newfocusID, True)
            End If

            SetUserFocus(newID, True)

        End If

        ' The new ID is remembered for the next call, which is how the next call knows what to
        ' remove.
        m_SelectID = newID

        Return Nothing
    End Function

    ''' <summary>
    ''' 只能取消子节点的焦点
    ''' </summary>
    Public Function SetUserFocus(id As String, bFocus As Boolean)
        ' An empty or blank ID is ignored; otherwise the search starts at the top-level function
        ' list.
        If id.Trim.Length = 0 Then Return 0

        SetFocus_Funlist(m_LotDoc.m_LotXmlFunList, id, bFocus)

        Return Nothing
    End Function

    ''' <summary>
    ''' 设置父IDFRM
    ''' </summary>
    Public Function ShowChild_Add_HMiniBox(frm As Control, bVisible As Boolean)
        ' Shows or hides the Add slots and mini buttons of one element: HText Add slots found
        ' directly in frm or one level down inside an HFlowLayoutPanel, and HMiniButtons directly
        ' in frm. Other controls are left alone.
        If frm Is Nothing Then Return 0

        For Each ctl As Control In frm.Controls
            If ctl.GetType.FullName = GetType(HFlowLayoutPanel).FullName Then
                '是Fun的本行
                For Each c2 As Control In ctl.Controls
                    If c2.GetType.FullName = GetType(HText).FullName Then
                        If CType(c2, HText).m_Action = HText_Action.Add Then
                            c2.Visible = bVisible
                        End If
                    End If
                Next
            End If

            If ctl.GetType.FullName = GetType(HText).FullName Then
                If CType(ctl, HText).m_Action = HText_Action.Add Then
                    ctl.Visible = bVisible
                End If
            End If

            If ctl.GetType.FullName = GetType(HMiniButton).FullName Then
                ctl.Visible = bVisible
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' 设置真正的控件的LAYOUT
    ''' </summary>
    Public Function ShowChild_HMiniBox(frm As Control, bVisible As Boolean)
        ' Toggles only the mini buttons placed directly in frm.
        If frm Is Nothing Then Return 0

        For Each ctl As Control In frm.Controls
            'HMiniButton
            If ctl.GetType.FullName = GetType(HMiniButton).FullName Then
                ctl.Visible = bVisible
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' A focused function gets a yellow background and a border, and its Add slots and mini buttons
    ''' appear. Its object values get a border, and its attribute values a border and their mini
    ''' buttons. Set and Function variables are skipped.
    ''' </summary>
    Public Function DoFocus_Fun(shFun As ShowFunction, bFocus As Boolean)
        If bFocus Then
            shFun.ctlFrm.backcolor = Color.LemonChiffon
            shFun.ctlFrm.BorderStyle = BorderStyle.FixedSingle
        Else
            shFun.ctlFrm.backcolor = Color.White
            shFun.ctlFrm.BorderStyle = BorderStyle.None
        End If

        ShowChild_Add_HMiniBox(shFun.ctlFrm, bFocus)

        For Each itm As ShowFunctionItem In shFun.itemList
            Select Case itm.m_ItemClass
                Case shItemClass.Info
                Case shItemClass.Var
                    Select Case itm.m_VarType
                        '暂时不处理Set，Function
                        Case GrmIType.tSet
                        Case GrmIType.tFunction
                        Case Else
                            If itm.varList IsNot Nothing Then
                                For Each shAttr As ShowObjectAttr In itm.varList
                                    If shAttr.ObjectOrAttr = "Object" Then
                                        DoFocus_Object(shAttr, bFocus)
                                    End If
                                    If shAttr.ObjectOrAttr = "Attr" Then
                                        If bFocus Then
                                            shAttr.ctlFrm.backcolor = Color.LightBlue
                                            shAttr.ctlFrm.BorderStyle = BorderStyle.FixedSingle
                                        Else
                                            ' Both branches keep LightBlue, so focus changes only
                                            ' the border of an attribute.
                                            shAttr.ctlFrm.backcolor = Color.LightBlue
                                            shAttr.ctlFrm.BorderStyle = BorderStyle.None
                                        End If
                                        ShowChild_HMiniBox(shAttr.ctlFrm, bFocus)
                                    End If
                                Next
                            End If
                    End Select
            End Select
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Changes only the border of an object nested in a focused group.
    ''' </summary>
    Public Function DoFocus_Object(attr As ShowObjectAttr, bFocus As Boolean)
        If bFocus Then
            attr.ctlFrm.BorderStyle = BorderStyle.FixedSingle
        Else
            attr.ctlFrm.BorderStyle = BorderStyle.None
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Used when the object itself is selected. Its text boxes turn yellow, and for the literal
    ''' kinds (text, number, cell) the box becomes editable, white and at least 40 wide; number
    ''' input is restricted for the number kind. Unfocusing makes them read-only again and resizes
    ''' them.
    ''' </summary>
    Public Function DoFocus_Object2(attr As ShowObjectAttr, bFocus As Boolean)
        If bFocus Then
            attr.ctlFrm.BorderStyle = BorderStyle.FixedSingle

            Dim c1 As Control
            For Each c1 In attr.ctlFrm.Controls
                If c1.GetType.FullName = GetType(HText).FullName Then
                    '设置颜色
                    Dim ct1 As HText = c1
                    ct1.BackColor = Color.Yellow

                    If attr.m_Name = "文本" Or attr.m_Name = "数字" Or attr.m_Name = "单元格" Then
                        ct1.ReadOnly = False

                        ct1.BackColor = Color.White

                        If attr.m_Name = "数字" Then
                            ct1.m_bOnlyNumberInput = True
                        Else
                            ct1.m_bOnlyNumberInput = False
                        End If

                        If ct1.Width < 40 Then ct1.Width = 40
                    End If
                End If
            Next

        Else
            attr.ctlFrm.BorderStyle = BorderStyle.None

            Dim c11 As Control
            For Each c11 In attr.ctlFrm.Controls
                If c11.GetType.FullName = GetType(HText).FullName Then
                    '设置颜色
                    Dim ct1 As HText = c11
                    ct1.BackColor = Color.LightBlue
                    ct1.ReadOnly = True
                    ' After editing, the box is refitted to its content.
                    ct1.AutoWidth()
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Highlights an attribute group: its frame border, its Add slots and mini buttons, and the
    ''' borders of the values inside its items. The background stays LightBlue either way.
    ''' </summary>
    Public Function DoFocus_Attr(attr As ShowObjectAttr, bFocus As Boolean)

        If bFocus Then
            attr.ctlFrm.backcolor = Color.LightBlue
            attr.ctlFrm.BorderStyle = BorderStyle.FixedSingle
        Else
            attr.ctlFrm.backcolor = Color.LightBlue
            attr.ctlFrm.BorderStyle = BorderStyle.None

        End If
        ShowChild_Add_HMiniBox(attr.ctlFrm, bFocus)

        If attr.itemList Is Nothing Then Return 0
        For Each itm As ShowObjectAttrItem In attr.itemList
            Select Case itm.m_ItemClass
                Case shItemClass.Info
                Case shItemClass.Var
                    '属性的Var不可能包含更多类型
                    If itm.varList Is Nothing Then Exit Select
                    For Each shAttr As ShowObjectAttr In itm.varList
                        If shAttr.ObjectOrAttr = "Object" Then
                            DoFocus_Object(shAttr, bFocus)
                        End If
                        If shAttr.ObjectOrAttr = "Attr" Then
                            If bFocus Then
                                shAttr.ctlFrm.backcolor = Color.LightBlue
                                shAttr.ctlFrm.BorderStyle = BorderStyle.FixedSingle
                            Else
                                shAttr.ctlFrm.backcolor = Color.LightBlue
                                shAttr.ctlFrm.BorderStyle = BorderStyle.None
                            End If

                            ShowChild_HMiniBox(shAttr.ctlFrm, bFocus)
                        End If

                    Next
            End Select
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' 设定FUNCTION中的焦点
    ''' </summary>
    ''' <param name="funList"> FunList Or ShowFunction.FunList</param>
    ''' <param name="id">LstViwItem中的ImageKey</param>
    Public Function SetFocus_Funlist(ByRef funList As List(Of ShowFunction), id As String, bFocus As Boolean) As Boolean
        ' Depth-first search. A match on a function's ID or on one of its items' m_VarID
        ' highlights the whole function; otherwise nested function lists and variable lists are
        ' searched. The first match stops the search and returns True.
        If id.Trim.Length = 0 Then Return False

        For Each fc As ShowFunction In funList
            If fc.m_ID = id Then
                '找到
                DoFocus_Fun(fc, bFocus)
                Return True
            End If

            For Each fci As ShowFunctionItem In fc.itemList
                If fci.m_VarID = id Then
                    '找到
                    DoFocus_Fun(fc, bFocus)
                    Return True
                End If

                If fci.funList IsNot Nothing Then
                    If SetFocus_Funlist(fci.funList, id, bFocus) Then Return True
                End If

                If fci.varList IsNot Nothing Then
                    If SetFocus_Varlist(fci.varList, id, bFocus) Then Return True
                End If
            Next
        Next

        Return False
    End Function

    Public Function SetFocus_Varlist(ByRef varList As List(Of ShowObjectAttr), id As String, bFocus As Boolean) As Boolean
        If id.Trim.Length = 0 Then Return False

        For Each Ob As ShowObjectAttr In varList
            ' A matching object is treated as the selected element itself, while a matching
            ' attribute highlights its whole group.
            If Ob.m_ID = id Then
                '找到
                If Ob.ObjectOrAttr = "Object" Then
                    DoFocus_Object2(Ob, bFocus)
                End If
                If Ob.ObjectOrAttr = "Attr" Then
                    DoFocus_Attr(Ob, bFocus)
                End If
                Return True
            End If

            If Ob.itemList Is Nothing Then
            Else
                For Each Ai As ShowObjectAttrItem In Ob.itemList
                    ' A match on an attribute item's variable ID highlights the attribute that
                    ' owns it.
                    If Ai.m_VarID = id Then
                        '找到
                        DoFocus_Attr(Ob, bFocus)
                        Return True
                    End If

                    If Ai.varList IsNot Nothing Then
                        If SetFocus_Varlist(Ai.varList, id, bFocus) Then Return True
                    End If
                Next
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns the ID of the group an element belongs to, or "" when the ID is unknown. An
    ''' attribute that has variables is its own group; an attribute without variables is treated
    ''' like an object and resolves to the owner two levels up, which is the function for a function
    ''' item and the attribute for an attribute item.
    ''' </summary>
    Public Function GetFocusParentID(id As String) As String
        On Error Resume Next

        Dim sid As String = ""

        Dim parentItem As Object = Me.m_LotDoc.GetItem_ByID(id)

        If parentItem Is Nothing Then
            Return ""
        End If

        '根据m_ID,找父节点
        Dim shAttr As ShowObjectAttr
        Select Case parentItem.GetType.FullName
            '将所有传入值转换为FunctionID或者AttrID的值
            Case GetType(ShowFunction).FullName
                sid = parentItem.m_ID
            Case GetType(ShowFunctionItem).FullName
                sid = parentItem.parent.m_ID
            Case GetType(ShowObjectAttr).FullName
                shAttr = parentItem

                If shAttr.ObjectOrAttr = "Attr" Then
                    If shAttr.GetVarCount() > 0 Then
                        Return shAttr.m_ID
                    End If
                End If

                If shAttr.parent.GetType.FullName = GetType(ShowFunctionItem).FullName Then
                    sid = shAttr.parent.parent.m_ID
                End If

                If shAttr.parent.GetType.FullName = GetType(ShowObjectAttrItem).FullName Then
                    sid = shAttr.parent.parent.m_ID
                End If

            Case GetType(ShowObjectAttrItem).FullName
                '传入的ATTRITEMS值转换为ATTR的ID
                sid = parentItem.parent.m_ID
        End Select

        Return sid
    End Function


    'DEPRECATED
    Public Function BlinkByID(id As String) As Boolean
        ' Flashes a function or attribute frame: the background turns yellow, and the border style
        ' steps through three values with 80 ms pauses on the calling thread. For example,
        ' starting from None (0), the steps are 1, 2 and 0 before the original style is set again.
        ' Mod 3 keeps each value within the three BorderStyle members.
        On Error GoTo BlinkByID_err

        Dim parentItem As Object = Me.Get_Fun_Object_Attr(id)

        If parentItem Is Nothing Then Return False

        If parentItem.GetType.FullName <> GetType(ShowFunction).FullName And
            parentItem.GetType.FullName <> GetType(ShowObjectAttr).FullName Then

            Return False
        End If

        If parentItem.ctlFrm Is Nothing Then Return False

        If parentItem.ctlFrm.GetType.FullName <> GetType(HFlowLayoutPanel).FullName Then
            Return False
        End If

        Dim flow As HFlowLayoutPanel
        flow = parentItem.ctlFrm

        flow.BackColor = Color.Yellow

        Dim borderstyle As BorderStyle
        borderstyle = flow.BorderStyle

        flow.BorderStyle = (borderstyle + 1) Mod 3

        Threading.Thread.Sleep(80)

        flow.BorderStyle = (borderstyle + 2) Mod 3

        Threading.Thread.Sleep(80)

        flow.BorderStyle = (borderstyle + 3) Mod 3

        Threading.Thread.Sleep(80)


        flow.BorderStyle = borderstyle

        Return True

BlinkByID_err:
        BackupSheet.PR(Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' Clicking a problem in the list highlights the element it refers to; multi-selection or an
    ''' empty selection is ignored.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        '设置焦点
        If Me.ListView1.SelectedItems.Count <> 1 Then
            Exit Sub
        End If

        Dim Lvlt As ListViewItem = Me.ListView1.SelectedItems(0)
        ' The ImageKey was set to the element ID by DoCheckAll.
        Dim CurSelID As String = Lvlt.ImageKey
        SetNewFocus(CurSelID)

    End Sub

End Class
