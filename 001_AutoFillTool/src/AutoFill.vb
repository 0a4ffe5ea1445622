''' <summary>
''' Runs a step-by-step form that fills an Excel area from another area. s is the source side and d
''' the side to fill. Clicking a drawn box lets the user pick an Excel range for that box, and
''' CheckSettingOK enables the first Next button once every range both sides need is set. GenHLCtls
''' then builds label controls for both sides. Dropping a label onto one from the other side records
''' a link in rtMag, and a link enables the second Next button. DoFill passes both areas and the
''' links to fillAlg, calling Init before DoFillData.
''' </summary>
Public Class AutoFill
    Private s As New RelateArea
    Private d As New RelateArea
    ''' <summary>
    ''' Holds the source-to-target label links, and is emptied whenever the label controls are
    ''' rebuilt or freed.
    ''' </summary>
    Private rtMag As New RelateMag
    Private fillAlg As New AutoFillAlg
    ''' <summary>
    ''' The owning form, used to minimize and restore the window around range picking and to enable
    ''' its Next buttons.
    ''' </summary>
    Private pForm As AutoFilTable
    Public Sub New(ByRef p As AutoFilTable)
        pForm = p
    End Sub
#Region "Check"
    ''' <summary>
    ''' Validates step zero: both sides must have ranges, then each side's row and column ranges
    ''' must match its data. IsRCMatch fills errMsg, and the side that failed is put in front of it.
    ''' The first failed check returns False, so only one message is reported.
    ''' </summary>
    Public Function CheckStep0(ByRef errMsg As String) As Boolean
        ' Or evaluates both IsRngsNull calls, and a missing range on either side gives the same
        ' message, which asks the user to click a box and select cells.
        If s.IsRngsNull Or d.IsRngsNull Then
            errMsg = "您还未选取单元格！ 请在方块中单击，选取单元格！"
            Return False
        End If
        If Not s.IsRCMatch(errMsg) Then
            errMsg = "源数据：" & errMsg
            Return False
        End If
        If Not d.IsRCMatch(errMsg) Then
            errMsg = "待填写区：" & errMsg
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Step one has no checks and always passes.
    ''' </summary>
    Public Function CheckStep1() As Boolean
        Return True
    End Function
#End Region
    ''' <summary>
    ''' Resets the source side's step-zero data and draws its boxes at (10, 70) under ref_parent. It
    ''' always wires the data box, wires the column box for Col and RC, and wires the row box for
    ''' Row and RC. Under On Error Resume Next a failing statement is skipped and the later ones
    ''' still run, which also covers SetFrmCtlEvents touching the target side's boxes.
    ''' </summary>
    Public Function GenCtls_Src(ByRef ref_parent As System.Windows.Forms.Control, _
                           ByVal t As ATType)
        On Error Resume Next
        s.ClearData_Step0()
        s.DrawCtls(ref_parent, New Point(10, 70), t)
        SetFrmCtlEvents(True)
        AddHandler s.data.MouseClick, AddressOf sdata_MouseClick
        If t = ATType.Col Then AddHandler s.col.MouseClick, AddressOf scol_MouseClick
        If t = ATType.Row Then AddHandler s.row.MouseClick, AddressOf srow_MouseClick
        If t = ATType.RC Then
            AddHandler s.col.MouseClick, AddressOf scol_MouseClick
            AddHandler s.row.MouseClick, AddressOf srow_MouseClick
        End If
    End Function
    ''' <summary>
    ''' Same sequence as GenCtls_Src for the target side, wiring the d handlers.
    ''' </summary>
    Public Function GenCtls_Dst(ByRef ref_parent As System.Windows.Forms.Control, _
                           ByVal t As ATType)
        On Error Resume Next
        d.ClearData_Step0()
        d.DrawCtls(ref_parent, New Point(10, 70), t)
        SetFrmCtlEvents(True)
        AddHandler d.data.MouseClick, AddressOf ddata_MouseClick
        If t = ATType.Col Then AddHandler d.col.MouseClick, AddressOf dcol_MouseClick
        If t = ATType.Row Then AddHandler d.row.MouseClick, AddressOf drow_MouseClick
        If t = ATType.RC Then
            AddHandler d.col.MouseClick, AddressOf dcol_MouseClick
            AddHandler d.row.MouseClick, AddressOf drow_MouseClick
        End If

    End Function
    ''' <summary>
    ''' Turns reaction on or off only for the boxes a side has under its aType, setting the target
    ''' side before the source side. For RC the pre box is switched off whatever en is.
    ''' </summary>
    Public Function SetFrmCtlEvents(ByVal en As Boolean)
        On Error Resume Next
        d.data.SetEnableReaction(en)
        If d.aType = ATType.Col Then d.col.SetEnableReaction(en)
        If d.aType = ATType.Row Then d.row.SetEnableReaction(en)
        If d.aType = ATType.RC Then
            d.col.SetEnableReaction(en)
            d.row.SetEnableReaction(en)
            d.pre.SetEnableReaction(False)
        End If
        s.data.SetEnableReaction(en)
        If s.aType = ATType.Col Then s.col.SetEnableReaction(en)
        If s.aType = ATType.Row Then s.row.SetEnableReaction(en)
        If s.aType = ATType.RC Then
            s.col.SetEnableReaction(en)
            s.row.SetEnableReaction(en)
            s.pre.SetEnableReaction(False)
        End If

    End Function
    ''' <summary>
    ''' Minimizes the form so the user can select cells in Excel, then restores it whether or not
    ''' the pick worked. On success tar holds the picked range.
    ''' </summary>
    Public Function UserGetRange(ByRef tar As Microsoft.Office.Interop.Excel.Range) As Boolean
        On Error Resume Next
        Dim msg As String = ""
        pForm.WindowState = FormWindowState.Minimized
        Dim success As Boolean = OpExcel.Instance.GetExcelRange(tar, msg)
        pForm.WindowState = FormWindowState.Normal
        If Not success Then
            ' An empty msg means nothing is shown, and the caller just keeps its old range.
            If msg <> "" Then MsgBox(msg)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Col needs cRng, Row needs rRng and RC needs both, and every side also needs dRng. If
    ''' anything is missing the function returns 0 without touching the button; otherwise it enables
    ''' the first Next button.
    ''' </summary>
    Public Function CheckSettingOK()
        Dim allgot As Boolean = True

        If s.dRng Is Nothing Or d.dRng Is Nothing Then allgot = False
        If s.aType = ATType.Col AndAlso s.cRng Is Nothing Then allgot = False
        If s.aType = ATType.Row AndAlso s.rRng Is Nothing Then allgot = False
        If s.aType = ATType.RC Then
            If s.cRng Is Nothing Then allgot = False
            If s.rRng Is Nothing Then allgot = False
        End If

        If d.aType = ATType.Col AndAlso d.cRng Is Nothing Then allgot = False
        If d.aType = ATType.Row AndAlso d.rRng Is Nothing Then allgot = False
        If d.aType = ATType.RC Then
            If d.cRng Is Nothing Then allgot = False
            If d.rRng Is Nothing Then allgot = False
        End If

        If Not allgot Then
            Return 0
        Else
            pForm.btns1_next.Enabled = True
        End If

    End Function
    ''' <summary>
    ''' Draws a medium, continuous border in the automatic color on the four outer edges of r, and
    ''' leaves the inner cell lines as they are.
    ''' </summary>
    Private Sub SetRangeBoarder(ByVal r As Microsoft.Office.Interop.Excel.Range)
        On Error Resume Next

        With r.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
            .TintAndShade = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
        End With
        With r.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
            .TintAndShade = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
        End With
        With r.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
            .TintAndShade = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
        End With
        With r.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
            .TintAndShade = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
        End With
    End Sub

#Region "events"
    ''' <summary>
    ''' A single left click picks a range, stores it as the source column range, shows its address
    ''' and rechecks the settings; if the pick fails, the old range stays. A single right click
    ''' shows the stored range in Excel. The other five handlers follow this pattern for their own
    ''' box and field.
    ''' </summary>
    Private Sub scol_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
            Dim r As Microsoft.Office.Interop.Excel.Range = Nothing
            If Not UserGetRange(r) Then Exit Sub
            s.cRng = r
            s.col.ShowString(OpExcel.Instance.GetRangeAddrStyle(r))
            CheckSettingOK()
        End If
        ' If nothing was picked yet, s.cRng is Nothing and is passed on as it is.
        If e.Button = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then OpExcel.Instance.ShowUserSelectRange(s.cRng)
    End Sub
    Private Sub srow_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
            Dim r As Microsoft.Office.Interop.Excel.Range = Nothing
            If Not UserGetRange(r) Then Exit Sub
            s.rRng = r
            s.row.ShowString(OpExcel.Instance.GetRangeAddrStyle(r))
            CheckSettingOK()
        End If
        If e.Button = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then OpExcel.Instance.ShowUserSelectRange(s.rRng)
    End Sub
    Private Sub sdata_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
            Dim r As Microsoft.Office.Interop.Excel.Range = Nothing
            If Not UserGetRange(r) Then Exit Sub
            s.dRng = r
            s.data.ShowString(OpExcel.Instance.GetRangeAddrStyle(r))
            CheckSettingOK()
        End If
        If e.Button = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then OpExcel.Instance.ShowUserSelectRange(s.dRng)
    End Sub

    Private Sub dcol_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
            Dim r As Microsoft.Office.Interop.Excel.Range = Nothing
            If Not UserGetRange(r) Then Exit Sub
            d.cRng = r
            d.col.ShowString(OpExcel.Instance.GetRangeAddrStyle(r))
            CheckSettingOK()
        End If
        If e.Button = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then OpExcel.Instance.ShowUserSelectRange(d.cRng)
    End Sub
    Private Sub drow_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
            Dim r As Microsoft.Office.Interop.Excel.Range = Nothing
            If Not UserGetRange(r) Then Exit Sub
            d.rRng = r
            d.row.ShowString(OpExcel.Instance.GetRangeAddrStyle(r))
            CheckSettingOK()
        End If
        If e.Button = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then OpExcel.Instance.ShowUserSelectRange(d.rRng)

    End Sub
    Private Sub ddata_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
            Dim r As Microsoft.Office.Interop.Excel.Range = Nothing
            If Not UserGetRange(r) Then Exit Sub
            d.dRng = r
            d.data.ShowString(OpExcel.Instance.GetRangeAddrStyle(r))
            CheckSettingOK()
        End If
        If e.Button = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then OpExcel.Instance.ShowUserSelectRange(d.dRng)

    End Sub
#End Region

#Region "HL ctls"
    ''' <summary>
    ''' 建立相关字段的分区域控件
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GenHLCtls()
        ' Builds the source labels, then the target labels, and then clears the links and the fill
        ' state, so rtMag starts empty for the new labels.
        GenHLCtls_Src()
        GenHLCtls_Dst()
        rtMag.ClearData()
        fillAlg.ClearData()
    End Function
    ''' <summary>
    ''' Undoes GenHLCtls: clears the step-one data and frees the label controls on both sides, then
    ''' drops all links and the fill state.
    ''' </summary>
    Public Function ClearData_HLCtls()
        s.ClearData_Step1()
        s.FreeHLCtls()
        d.ClearData_Step1()
        d.FreeHLCtls()
        rtMag.ClearData()
        fillAlg.ClearData()
    End Function
    ''' <summary>
    ''' 源数据中建立分字段的的控件
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GenHLCtls_Src()
        On Error Resume Next
        s.ClearData_Step1()
        ' STAG and DTAG become the label Tags that DoConnectRelate uses to tell source from target.
        s.GenHLCtls(CtlNameRle.STAG)

        ' Each row and column label takes drops through its own side's handler and shares
        ' HL_MouseClick for right clicks.
        For i = 0 To s.rHL.Count - 1
            AddHandler s.rHL(i).DragDrop, AddressOf srHL_DragDrop
            AddHandler s.rHL(i).MouseClick, AddressOf HL_MouseClick
        Next
        For i = 0 To s.cHL.Count - 1
            AddHandler s.cHL(i).DragDrop, AddressOf scHL_DragDrop
            AddHandler s.cHL(i).MouseClick, AddressOf HL_MouseClick
        Next
    End Function
    ''' <summary>
    ''' 待查区域中建立分区域的字段控件
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GenHLCtls_Dst()
        On Error Resume Next
        d.ClearData_Step1()
        d.GenHLCtls(CtlNameRle.DTAG)

        For i = 0 To d.rHL.Count - 1
            AddHandler d.rHL(i).DragDrop, AddressOf drHL_DragDrop
            AddHandler d.rHL(i).MouseClick, AddressOf HL_MouseClick

        Next
        For i = 0 To d.cHL.Count - 1
            AddHandler d.cHL(i).DragDrop, AddressOf dcHL_DragDrop
            AddHandler d.cHL(i).MouseClick, AddressOf HL_MouseClick
        Next
    End Function
    ''' <summary>
    ''' Enables the second Next button while at least one link exists and disables it when none
    ''' does.
    ''' </summary>
    Public Function CheckRelateOK()
        If rtMag.rtLst.Count > 0 Then
            pForm.btns2_next.Enabled = True
        Else
            pForm.btns2_next.Enabled = False
        End If
    End Function
    ''' <summary>
    ''' Turns a label dropped onto another label into a link. A link must join a source label (Tag
    ''' STAG) with a target label (Tag DTAG). The pair always goes to AddRelate as source then target,
    ''' whichever side the drag started from. Returns False if the drag carries no HLabel or both
    ''' ends are on the same side.
    ''' </summary>
    Private Function DoConnectRelate(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If Not e.Data.GetDataPresent(GetType(HLabel)) Then Return False
        Dim HLold As HLabel = e.Data.GetData(GetType(HLabel))
        Dim HLnew As HLabel = sender
        ' The colon puts Return False inside the single-line If, so only a same-side drop stops
        ' here, after the message is shown.
        If HLold.Tag = HLnew.Tag Then MsgBox("请按 [数据区域]-[待查区域]  一一对应的关系进行字段关联！") : Return False

        If HLold.Tag = CtlNameRle.STAG Then
            rtMag.AddRelate(HLold, HLnew)
        Else
            rtMag.AddRelate(HLnew, HLold)
        End If
        Return True
    End Function
    ''' <summary>
    ''' All four drop handlers do the same two steps. CheckRelateOK reads the link count directly,
    ''' so it gives the right state whether or not the drop made a link.
    ''' </summary>
    Private Sub srHL_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs)
        DoConnectRelate(sender, e)
        CheckRelateOK()
    End Sub
    Private Sub scHL_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs)
        DoConnectRelate(sender, e)
        CheckRelateOK()
    End Sub
    Private Sub drHL_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs)
        DoConnectRelate(sender, e)
        CheckRelateOK()
    End Sub
    Private Sub dcHL_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs)
        DoConnectRelate(sender, e)
        CheckRelateOK()
    End Sub
    ''' <summary>
    ''' A single right click on a label shows that label's m_range in Excel. The form is minimized
    ''' first and is not restored here.
    ''' </summary>
    Private Sub HL_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then
            Dim labelCheckSel As HLabel = sender
            pForm.WindowState = FormWindowState.Minimized
            OpExcel.Instance.ShowUserSelectRange(labelCheckSel.m_range)
        End If
    End Sub
#End Region

#Region "补充设置"
    ''' <summary>
    ''' These settings reach the fill only through fillAlg, so they must be set before DoFill.
    ''' </summary>
    Public Sub SetValueSep(ByVal v As String)
        fillAlg.SetValueSep(v)
    End Sub
    Public Sub SetMergeSameFlg(ByVal b As Boolean)
        fillAlg.SetMergeSameFlg(b)
    End Sub
#End Region
#Region "Fill"
    ''' <summary>
    ''' Init hands fillAlg both areas and the link list, and it runs before DoFillData.
    ''' </summary>
    Public Function DoFill()
        fillAlg.Init(s, d, rtMag)
        fillAlg.DoFillData()
    End Function
#End Region
End Class
