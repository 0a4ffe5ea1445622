' Builds a WinForms panel inside a caller-supplied parent that shows Excel ranges as labels, laid
' out according to the mode in aType (Col, Row or RC). DrawCtls runs first: it sets the mode,
' replaces any earlier panel with a new frm, creates the sub-panels that mode needs and gives them
' background images. Once the caller has assigned rRng, cRng and dRng, IsRngsNull and IsRCMatch
' check them against the mode. GenHLCtls then removes the images and old labels and creates one
' HLabel per row of rRng and/or per column of cRng, keeping them in rHL and cHL. The ClearData and
' Free functions reset ranges, label arrays and controls.
Imports Microsoft.Office.Interop
''' <summary>
''' S:规则选择列表
''' D:操作对象列表
''' R:行
''' C:列
''' HL:超链接
''' </summary>
''' <remarks></remarks>
Public Class RelateArea
    ''' <summary>
    ''' Container that DrawCtls adds frm to; it holds whatever was passed on the most recent
    ''' DrawCtls call.
    ''' </summary>
    Private parent As Control
    ''' <summary>
    ''' Layout mode that every branch in this class tests: it decides which ranges are required,
    ''' which sub-panels exist and which label sets are generated. DrawCtls overwrites it.
    ''' </summary>
    Public aType As ATType = ATType.Col

    ' S 规则选择
    ' D 操作对象
    Public frm As FlowLayoutPanel = Nothing
    ''' <summary>
    ''' Sub-panels inside frm. Only those used by the current mode are created, so in Col mode pre
    ''' and row stay Nothing, and in Row mode pre and col do.
    ''' </summary>
    Public pre, row, col, data As HFrm
    ''' <summary>
    ''' rRng supplies one label per row (Row, RC), cRng one label per column (Col, RC), and dRng is
    ''' the data range whose size they are checked against.
    ''' </summary>
    Public rRng As Excel.Range = Nothing
    Public cRng As Excel.Range = Nothing
    Public dRng As Excel.Range = Nothing


    ''' <summary>
    ''' Labels indexed by zero-based row of rRng and column of cRng respectively.
    ''' </summary>
    Public rHL() As HLabel = Nothing
    Public cHL() As HLabel = Nothing
#Region "函数标记信息"

    ''' <summary>
    ''' Drops the three range references, after which IsRngsNull returns True in every mode; labels
    ''' and panels are left alone.
    ''' </summary>
    Public Function ClearData_Step0()
        rRng = Nothing
        cRng = Nothing
        dRng = Nothing
    End Function

    ''' <summary>
    ''' Array.Clear sets each slot to Nothing but keeps the array length; the labels themselves stay
    ''' in the row and col panels until FreeHLCtls disposes them.
    ''' </summary>
    Public Function ClearData_Step1()
        On Error Resume Next
        If (rHL Is Nothing = False) Then Array.Clear(rHL, 0, rHL.Length)
        If (cHL Is Nothing = False) Then Array.Clear(cHL, 0, cHL.Length)
    End Function

#End Region

#Region "绘制相关区域"
    ''' <summary>
    ''' 行列都不为null，返回false
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsRngsNull() As Boolean
        ' dRng is required in every mode; for example, RC mode with cRng set but rRng Nothing also
        ' returns True.
        If dRng Is Nothing Then
            Return True
        End If
        If aType = ATType.Col Then
            If cRng Is Nothing Then Return True
        End If
        If aType = ATType.Row Then
            If rRng Is Nothing Then Return True
        End If
        If aType = ATType.RC Then
            If cRng Is Nothing Then Return True
            If rRng Is Nothing Then Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' 行列数量匹配
    ''' </summary>
    ''' <param name="errMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsRCMatch(ByRef errMsg As String) As Boolean
        ' Errors raised during the comparisons do not reach the caller, so run this once
        ' IsRngsNull has returned False.
        On Error Resume Next
        ' ret only ever changes to False, and errMsg keeps its incoming value when all counts
        ' match. In RC mode with both counts wrong, errMsg ends with the column message because it
        ' is written last. Example: cRng with 5 rows against dRng with 4 rows in Col mode returns
        ' False with the row message.
        Dim ret As Boolean = True

        If Me.aType = ATType.Col Then
            If Me.cRng.Rows.Count <> Me.dRng.Rows.Count Then
                errMsg = "条件和数据的行数不一样。"
                ret = False
            End If
        End If

        If Me.aType = ATType.Row Then
            If Me.rRng.Columns.Count <> Me.dRng.Columns.Count Then
                errMsg = "条件和数据的列数不一样。"
                ret = False
            End If
        End If

        If Me.aType = ATType.RC Then
            If Me.cRng.Rows.Count <> Me.dRng.Rows.Count Then
                errMsg = "条件和数据的行数不一样。"
                ret = False
            End If
            If Me.rRng.Columns.Count <> Me.dRng.Columns.Count Then
                errMsg = "条件和数据的列数不一样。"
                ret = False
            End If
        End If

        Return ret
    End Function

    Public Function FreeFrmCtls()
        On Error Resume Next
        If (frm Is Nothing = False) Then
            ' Always disposing index 0 works because a disposed control leaves its parent's
            ' Controls collection, so Count shrinks to zero; disposing each sub-panel also
            ' disposes the labels inside it.
            Do While frm.Controls.Count > 0 : frm.Controls(0).Dispose() : Loop
            frm.Dispose()
            frm = Nothing
        End If
        ' The sub-panel fields are cleared so they no longer refer to disposed controls.
        pre = Nothing : row = Nothing : col = Nothing : data = Nothing
    End Function

    ''' <summary>
    ''' 绘制表单
    ''' </summary>
    ''' <param name="ref_parent"></param>
    ''' <remarks></remarks>
    Public Function DrawCtls(ByRef ref_parent As Control, ByVal startPos As Point, ByVal t As ATType)
        ' aType must be set before the DrawType and SetFrmBgImage branches that read it, and the
        ' old frm is freed before the new one is added, so parent holds one frm at a time.
        aType = t
        parent = ref_parent
        FreeFrmCtls()
        frm = New FlowLayoutPanel
        frm.Location = startPos
        ' Sub-panel sizes are chosen to fit this 350x320 area: Col puts 256 and 81 wide side by
        ' side, Row stacks 245 and 65 tall, and RC forms a 2x2 grid of 140+190 wide by 140+170
        ' tall as the flow panel wraps.
        frm.Size = New Size(350, 320)
        parent.Controls.Add(frm)
        ' Raises frm above the parent's other controls at the same position.
        frm.BringToFront()

        If aType = ATType.Col Then DrawType_Col()
        If aType = ATType.Row Then DrawType_Row()
        If aType = ATType.RC Then DrawType_RC()
        SetFrmBgImage()
    End Function

    ''' <summary>
    ''' Scrollable left-to-right row panel for rRng labels, with the data panel underneath.
    ''' </summary>
    Private Function DrawType_Row()
        row = New HFrm : row.Size = New Size(340, 245) : row.AutoScroll = True : row.FlowDirection = FlowDirection.LeftToRight : frm.Controls.Add(row)
        data = New HFrm : data.Size = New Size(340, 65) : frm.Controls.Add(data)
    End Function

    ''' <summary>
    ''' Scrollable top-down col panel for cRng labels, with a narrow data panel to its right.
    ''' </summary>
    Private Function DrawType_Col()
        col = New HFrm : col.Size = New Size(256, 315) : col.AutoScroll = True : col.FlowDirection = FlowDirection.TopDown : frm.Controls.Add(col)
        data = New HFrm : data.Size = New Size(81, 315) : frm.Controls.Add(data)
    End Function

    ''' <summary>
    ''' Added in this order, pre and row fill the first line and col and data wrap onto the second.
    ''' </summary>
    Private Function DrawType_RC()
        pre = New HFrm : pre.Size = New Size(140, 140) : frm.Controls.Add(pre)
        row = New HFrm : row.Size = New Size(190, 140) : row.AutoScroll = True : row.FlowDirection = FlowDirection.LeftToRight : frm.Controls.Add(row)
        col = New HFrm : col.Size = New Size(140, 170) : col.AutoScroll = True : col.FlowDirection = FlowDirection.TopDown : frm.Controls.Add(col)
        data = New HFrm : data.Size = New Size(190, 170) : frm.Controls.Add(data)
    End Function

    ''' <summary>
    ''' 设置表单背景图片
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SetFrmBgImage()
        ' ImageLayout.None draws each image at its natural size from the top-left corner;
        ' GenHLCtls removes these images.
        If Me.aType = ATType.Col Then
            col.BackgroundImage = My.Resources.c : col.BackgroundImageLayout = ImageLayout.None
            data.BackgroundImage = My.Resources.cd : data.BackgroundImageLayout = ImageLayout.None
        End If

        If Me.aType = ATType.Row Then
            row.BackgroundImage = My.Resources.r : row.BackgroundImageLayout = ImageLayout.None
            data.BackgroundImage = My.Resources.rd : data.BackgroundImageLayout = ImageLayout.None
        End If

        If Me.aType = ATType.RC Then
            pre.BackgroundImage = My.Resources.rc_p : pre.BackgroundImageLayout = ImageLayout.None
            col.BackgroundImage = My.Resources.rc_c : col.BackgroundImageLayout = ImageLayout.None
            row.BackgroundImage = My.Resources.rc_r : row.BackgroundImageLayout = ImageLayout.None
            data.BackgroundImage = My.Resources.rc_d : data.BackgroundImageLayout = ImageLayout.None
        End If

    End Function

    ''' <summary>
    ''' Touches only the panels created for the current mode, since the others are Nothing; data
    ''' exists in every mode.
    ''' </summary>
    Private Function ClearFrmBgImage()
        data.BackgroundImage = Nothing
        If (Me.aType = ATType.Col) Then col.BackgroundImage = Nothing
        If (Me.aType = ATType.Row) Then row.BackgroundImage = Nothing
        If (Me.aType = ATType.RC) Then row.BackgroundImage = Nothing : col.BackgroundImage = Nothing : pre.BackgroundImage = Nothing
    End Function

#End Region

#Region "redraw"


    ''' <summary>
    ''' 清空行列表单控件
    ''' </summary>
    ''' <remarks></remarks>
    Public Function FreeHLCtls()
        ' Disposes the labels but keeps the panels, so rHL and cHL still hold the disposed labels
        ' until the next GenHL call refills them.
        On Error Resume Next
        If (row Is Nothing = False) Then
            Do While row.Controls.Count > 0 : row.Controls(0).Dispose() : Loop
        End If
        If (col Is Nothing = False) Then
            Do While col.Controls.Count > 0 : col.Controls(0).Dispose() : Loop
        End If
    End Function

    ''' <summary>
    ''' 生成规则超链接
    ''' </summary>
    ''' <param name="tag">标记 题目 前置 区域</param>
    ''' <remarks></remarks>
    Public Function GenHLCtls(ByVal tag As String)
        On Error Resume Next

        ' Images and old labels are removed before new labels are added, so panels never show
        ' both.
        ClearFrmBgImage()
        FreeHLCtls()

        If Me.aType = ATType.Col Then GenHL_Col(tag)
        If Me.aType = ATType.Row Then GenHL_Row(tag)
        If Me.aType = ATType.RC Then GenHL_RC(tag)

    End Function

    Public Function GenHL_Row(ByVal tag As String)
        On Error Resume Next

        ' One label per rRng row, covering that row from its first to last column. Example: a 3x4
        ' rRng gives rHL(0..2), where rHL(2) covers cells (3,1)..(3,4) and is named tag &
        ' "_hl_r_2".
        Dim rCount As Integer = rRng.Rows.Count
        Dim cCount As Integer = rRng.Columns.Count

        If (rHL Is Nothing = False) Then Array.Clear(rHL, 0, rHL.Length)
        ' ReDim without Preserve allocates a new array of rCount slots; the Array.Clear above only
        ' empties the old one.
        ReDim rHL(rCount - 1)

        Dim hl As HLabel
        ' This local shadows the row field, which is why the panel is reached as Me.row below.
        Dim row As Integer
        Dim firstCell As Excel.Range
        Dim endCell As Excel.Range
        Dim mergeRng As Excel.Range
        Dim owner As String = ""

        For row = 0 To rCount - 1
            ' Excel Cells indexes from 1, hence row + 1.
            firstCell = rRng.Cells(row + 1, 1)
            endCell = rRng.Cells(row + 1, cCount)
            mergeRng = rRng.Application.Range(firstCell, endCell)
            owner = OpExcel.Instance.ReadRangeV(firstCell, False)
            ' Keeps at most the first three characters of the value; shorter values are used
            ' whole.
            If (owner.Length >= 3) Then owner = owner.Substring(0, 3)

            hl = New HLabel()
            hl.Size = New Size(300, 40)
            hl.SetText(OpExcel.Instance.GetRangeAddrStyle(firstCell) & "  [" & owner & "]")
            hl.m_range = mergeRng
            hl.m_rngType = RngType.R

            hl.Tag = tag
            ' tag plus ROWTAG or COLTAG plus the index gives distinct names for row and column
            ' labels under the same tag, for example "S_hl_r_0" against "S_hl_c_0".
            hl.Name = tag & CtlNameRle.ROWTAG & row.ToString
            Me.row.Controls.Add(hl)

            rHL(row) = hl
        Next

    End Function

    ''' <summary>
    ''' Column version of GenHL_Row: each label spans all cRng rows of one column. Example: a 10x2
    ''' cRng gives cHL(0..1), where cHL(1) covers (1,2)..(10,2) and is named tag &amp; "_hl_c_1".
    ''' </summary>
    Public Function GenHL_Col(ByVal tag As String)
        On Error Resume Next

        Dim rCount As Integer = cRng.Rows.Count
        Dim cCount As Integer = cRng.Columns.Count

        If (cHL Is Nothing = False) Then Array.Clear(cHL, 0, cHL.Length)
        ReDim cHL(cCount - 1)

        Dim hl As HLabel
        ' Shadows the col field, hence Me.col below.
        Dim col As Integer
        Dim firstCell As Excel.Range
        Dim endCell As Excel.Range
        Dim mergeRng As Excel.Range
        Dim owner As String

        For col = 0 To cCount - 1
            firstCell = cRng.Cells(1, col + 1)
            endCell = cRng.Cells(rCount, col + 1)
            mergeRng = cRng.Application.Range(firstCell, endCell)
            owner = OpExcel.Instance.ReadRangeV(firstCell, False)
            If (owner.Length >= 3) Then owner = owner.Substring(0, 3)

            hl = New HLabel()
            ' A tall 40x270 label fits inside the 315-high col panel.
            hl.Size = New Size(40, 270)
            hl.SetText(OpExcel.Instance.GetRangeAddrStyle(firstCell) & "  [" & owner & "]")
            hl.m_range = mergeRng
            hl.m_rngType = RngType.C

            hl.Tag = tag
            hl.Name = tag & CtlNameRle.COLTAG & col.ToString
            Me.col.Controls.Add(hl)

            cHL(col) = hl
        Next

    End Function

    ''' <summary>
    ''' Runs the row loop and then the column loop with the same logic, using smaller labels (180x40
    ''' and 40x160) that fit the 190-wide and 170-tall RC panels.
    ''' </summary>
    Public Function GenHL_RC(ByVal tag As String)
        On Error Resume Next

        ''''''''''''''''' row
        Dim rCount As Integer = rRng.Rows.Count
        Dim cCount As Integer = rRng.Columns.Count

        If (rHL Is Nothing = False) Then Array.Clear(rHL, 0, rHL.Length)
        ReDim rHL(rCount - 1)

        Dim hl As HLabel
        Dim row As Integer
        Dim firstCell As Excel.Range
        Dim endCell As Excel.Range
        Dim mergeRng As Excel.Range
        Dim owner As String

        For row = 0 To rCount - 1
            firstCell = rRng.Cells(row + 1, 1)
            endCell = rRng.Cells(row + 1, cCount)
            mergeRng = rRng.Application.Range(firstCell, endCell)
            owner = OpExcel.Instance.ReadRangeV(firstCell, False)
            If (owner.Length >= 3) Then owner = owner.Substring(0, 3)

            hl = New HLabel()
            hl.Size = New Size(180, 40)
            hl.SetText(OpExcel.Instance.GetRangeAddrStyle(firstCell) & "  [" & owner & "]")
            hl.m_range = mergeRng
            hl.m_rngType = RngType.R

            hl.Tag = tag
            hl.Name = tag & CtlNameRle.ROWTAG & row.ToString
            Me.row.Controls.Add(hl)

            rHL(row) = hl
        Next

        ''''''''''''''''''' col

        rCount = cRng.Rows.Count
        cCount = cRng.Columns.Count

        If (cHL Is Nothing = False) Then Array.Clear(cHL, 0, cHL.Length)
        ReDim cHL(cCount - 1)

        Dim col As Integer
        For col = 0 To cCount - 1
            firstCell = cRng.Cells(1, col + 1)
            endCell = cRng.Cells(rCount, col + 1)
            mergeRng = cRng.Application.Range(firstCell, endCell)
            owner = OpExcel.Instance.ReadRangeV(firstCell, False)
            If (owner.Length >= 3) Then owner = owner.Substring(0, 3)

            hl = New HLabel()
            hl.Size = New Size(40, 160)
            hl.SetText(OpExcel.Instance.GetRangeAddrStyle(firstCell) & "  [" & owner & "]")
            hl.m_range = mergeRng
            hl.m_rngType = RngType.C

            hl.Tag = tag
            hl.Name = tag & CtlNameRle.COLTAG & col.ToString
            Me.col.Controls.Add(hl)

            cHL(col) = hl
        Next

    End Function

#End Region

End Class
