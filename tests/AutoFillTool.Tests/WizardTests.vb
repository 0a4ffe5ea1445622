Imports Microsoft.Office.Interop

''' <summary>
''' The wizard's jobs, each run through AutoFilTable as a user runs it, on a book of the Excel stand-in.
''' </summary>
Public Class WizardTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance of this class, and so a new form, for each test and disposes it
    ''' afterwards, so every test starts at step one.
    ''' </summary>
    Private ReadOnly m_form As New AutoFilTable

    Public Sub New()
        ' A WinForms control reports Visible as True only while its parents are shown, and the
        ' Visible assertions depend on that.
        m_form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_form.Dispose()
    End Sub

    Private Function Boxes(ByVal panel As Control) As List(Of HFrm)
        Return Descendants(panel).OfType(Of HFrm).ToList()
    End Function

    Private Function Labels(ByVal panel As Control) As List(Of HLabel)
        Return Descendants(panel).OfType(Of HLabel).ToList()
    End Function

    ''' <summary>Left-clicks the box and types the address into Excel's range dialog.</summary>
    Private Sub Pick(ByVal box As HFrm, ByVal address As String)
        ' The answer is set up before the click, since the range dialog opens while the click is
        ' being handled.
        Answer(address, "OK")
        LeftClick(box)
    End Sub

    ''' <summary>Picks the columns layout's boxes of both sides: headers then data.</summary>
    Private Sub PickCols(ByVal srcHead As String, ByVal srcData As String, ByVal dstHead As String, ByVal dstData As String)
        Dim s = Boxes(m_form.FrmMain.Panel1), d = Boxes(m_form.FrmMain.Panel2)
        ' Each side of the columns layout has two boxes: the headers at index 0 and the data at
        ' index 1.
        Pick(s(0), srcHead) : Pick(s(1), srcData) : Pick(d(0), dstHead) : Pick(d(1), dstData)
    End Sub

    Private Sub Drag(ByVal from As HLabel, ByVal onto As HLabel)
        ' The target's protected OnDragDrop is invoked through Raise, with the dragged label
        ' itself as the data and Link as both the allowed and the chosen effect, so no mouse drag
        ' is needed.
        Raise(onto, "OnDragDrop", New DragEventArgs(New DataObject(from), 0, 0, 0, DragDropEffects.Link, DragDropEffects.Link))
    End Sub

    Private Sub Fill(Optional ByVal sep As String = ",")
        m_form.tb_sep.Text = sep
        ' This OK answers the message box that the fill shows when it is done.
        Answer(Nothing, "OK")
        m_form.Btn_Fill.PerformClick()
    End Sub

    Private Function Csv(ByVal path As String) As String
        ' Every CRLF becomes a bar, so each expected string below ends with one bar per row, the
        ' last row included.
        Return IO.File.ReadAllText(path).Replace(vbCrLf, "|")
    End Function

    <Fact>
    Public Sub StartsOnStepOneWithColumnLayoutsDrawn()
        Assert.Equal(1, m_form.ComboBox1.SelectedIndex)
        Assert.Equal(2, Boxes(m_form.FrmMain.Panel1).Count)
        Assert.Equal(2, Boxes(m_form.FrmMain.Panel2).Count)
        Assert.True(m_form.Panel_srcStyle.Visible)
        Assert.Equal(Drawing.Color.White, m_form.FlatArea0.BackColor)
        Assert.False(m_form.btns1_next.Enabled)
    End Sub

    <Fact>
    Public Sub ChangingTheLayoutRedrawsTheBoxesWithGuidePictures()
        ' ComboBox1 shapes the source panel and ComboBox2 the target panel.
        m_form.ComboBox1.SelectedIndex = CInt(ATType.RC)
        m_form.ComboBox2.SelectedIndex = CInt(ATType.Row)
        Assert.Equal(4, Boxes(m_form.FrmMain.Panel1).Count)
        Assert.Equal(2, Boxes(m_form.FrmMain.Panel2).Count)
        Assert.All(Boxes(m_form.FrmMain.Panel1), Sub(b) Assert.NotNull(b.BackgroundImage))
    End Sub

    <Fact>
    Public Sub PickingRangesShowsAddressesKeepsOldOnCancelAndEnablesNext()
        NewBook("a,b")
        Dim s = Boxes(m_form.FrmMain.Panel1)
        Pick(s(0), "A1:A3")
        Assert.Equal("book!A1:A3", s(0).Text)
        Answer(Nothing, "Cancel")
        LeftClick(s(0))
        Assert.Equal("book!A1:A3", s(0).Text)
        Assert.False(m_form.btns1_next.Enabled)
        Pick(s(1), "B1:B3")
        Dim d = Boxes(m_form.FrmMain.Panel2)
        Pick(d(0), "book!D1:D3")
        Assert.False(m_form.btns1_next.Enabled)
        Pick(d(1), "E1:E3")
        Assert.True(m_form.btns1_next.Enabled)
    End Sub
    ''' <summary>
    ''' The source is in columns A to C and the target in E to G, split by the empty column D;
    ''' source keys fill rows 2 to 5 and target keys rows 2 to 4, whose data cells are blank, old
    ''' and keep.
    ''' </summary>
    Private Const ColBook As String = "名称,规格,数量,,名称,规格,数量" & vbCrLf & "苹果,大,3,,苹果,大," & vbCrLf &
        "苹果,小,5,,梨,中,old" & vbCrLf & "梨,中,7,,桃,小,keep" & vbCrLf & "苹果,大,4,,,,"

    ''' <summary>Picks the ranges of ColBook and goes to step 2.</summary>
    Private Function ToStepTwo() As String
        Dim path As String = NewBook(ColBook)
        PickCols("A2:B5", "C2:C5", "E2:F4", "G2:G4")
        m_form.btns1_next.PerformClick()
        Return path
    End Function

    Private Sub Click(ByVal c As Control)
        Raise(c, "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub RightClickShowsTheRangeSelectedInExcel()
        NewBook(ColBook)
        PickCols("A2:B5", "C2:C5", "E2:F4", "G2:G4")
        Dim xl As Excel.Application = OpExcel.Instance.GetXlApp
        ' A right-click makes Excel visible and selects the box's range, which reads back as an
        ' absolute address.
        RightClick(Boxes(m_form.FrmMain.Panel2)(1))
        Assert.True(xl.Visible)
        Assert.Equal("$G$2:$G$4", xl.Selection.Address)
        m_form.btns1_next.PerformClick()
        ' At step two, a key label selects its own column over the data rows, here B2:B5.
        RightClick(Labels(m_form.FrmMain.Panel1)(1))
        Assert.Equal("$B$2:$B$5", xl.Selection.Address)
    End Sub

    <Fact>
    Public Sub NextChecksTheRangesThenBuildsOneLabelPerHeaderColumn()
        NewBook(ColBook)
        Dim s = Boxes(m_form.FrmMain.Panel1)
        Pick(s(0), "A2:B5")
        Answer(Nothing, "OK")
        Click(m_form.FlatArea1)
        Assert.StartsWith("您还未选取单元格", Seen.Last())
        ' C2:C4 has three rows against four in A2:B5, so Next reports a row mismatch on the source
        ' side and builds no labels.
        PickCols("A2:B5", "C2:C4", "E2:F4", "G2:G4")
        Answer(Nothing, "OK")
        m_form.btns1_next.PerformClick()
        Assert.StartsWith("源数据：条件和数据的行数不一样。", Seen.Last())
        Assert.Empty(Labels(m_form.FrmMain.Panel1))
        Pick(s(1), "C2:C5")
        m_form.btns1_next.PerformClick()
        ' Each key column gets one label: the address of its first cell, two spaces, and that
        ' cell's value in brackets.
        Assert.Equal({"book!A2  [苹果]", "book!B2  [大]"}, Labels(m_form.FrmMain.Panel1).Select(Function(l) l.Text))
        Assert.Equal(2, Labels(m_form.FrmMain.Panel2).Count)
        Assert.True(m_form.lbl_leftInfo.Visible)
        Assert.Equal(Drawing.Color.White, m_form.FlatArea1.BackColor)
    End Sub

    <Fact>
    Public Sub DraggingLinksLabelsInOneColourAndASharedEndReplacesTheLink()
        ToStepTwo()
        Dim s = Labels(m_form.FrmMain.Panel1), d = Labels(m_form.FrmMain.Panel2)
        Dim green = s(0).BackColor
        Assert.False(m_form.btns2_next.Enabled)
        Drag(s(0), d(0))
        Assert.NotEqual(green, s(0).BackColor)
        Assert.Equal(s(0).BackColor, d(0).BackColor)
        Assert.True(m_form.btns2_next.Enabled)
        ' Dropping a second target onto a source label that is already linked moves the link: d(0)
        ' falls back to the unlinked colour and d(1) takes the link's colour.
        Drag(d(1), s(0))
        Assert.Equal(green, d(0).BackColor)
        Assert.Equal(s(0).BackColor, d(1).BackColor)
        Answer(Nothing, "OK")
        Drag(s(1), s(0))
        Assert.StartsWith("请按 [数据区域]-[待查区域]", Seen.Last())
        Assert.Equal(green, s(1).BackColor)
    End Sub

    <Fact>
    Public Sub PreviousAsksThenDropsTheLinksAndTheSidebarMovesBetweenSteps()
        ToStepTwo()
        Drag(Labels(m_form.FrmMain.Panel1)(0), Labels(m_form.FrmMain.Panel2)(0))
        Answer(Nothing, "No")
        m_form.btns2_prev.PerformClick()
        Assert.Equal(2, Labels(m_form.FrmMain.Panel1).Count)
        Click(m_form.FlatArea2)
        Assert.Equal(Drawing.Color.White, m_form.FlatArea2.BackColor)
        Click(m_form.FlatArea1)
        Assert.True(m_form.btns2_next.Enabled)
        ' Yes drops the labels and links but keeps the picked ranges, so Next on step one is
        ' enabled again.
        Answer(Nothing, "Yes")
        Click(m_form.FlatArea0)
        Assert.Empty(Labels(m_form.FrmMain.Panel1))
        Assert.True(m_form.btns1_next.Enabled)
        Assert.True(m_form.Panel_srcStyle.Visible)
        Answer(Nothing, "OK")
        Click(m_form.FlatArea2)
        Assert.StartsWith("请先进入步骤二！", Seen.Last())
        Click(m_form.FlatArea1)
        Assert.Equal(2, Labels(m_form.FrmMain.Panel2).Count)
        Assert.False(m_form.btns2_next.Enabled)
    End Sub

    <Fact>
    Public Sub FillColumnsJoinsSharedKeysAndKeepsUnmatchedCells()
        Dim path As String = ToStepTwo()
        Dim s = Labels(m_form.FrmMain.Panel1), d = Labels(m_form.FrmMain.Panel2)
        Drag(s(0), d(0)) : Drag(s(1), d(1))
        m_form.btns2_next.PerformClick()
        Fill(" ; ")
        Assert.StartsWith("已完成！", Seen.Last())
        ' Worked through: 苹果|大 matches source rows 2 and 5, which gives 3 and 4 joined by the
        ' separator; it was typed as space-semicolon-space but is written as a bare semicolon. 梨|中
        ' replaces old with 7, and 桃|小 has no match, so it keeps keep.
        Assert.Equal("名称,规格,数量,,名称,规格,数量|苹果,大,3,,苹果,大,3;4|苹果,小,5,,梨,中,7|梨,中,7,,桃,小,keep|苹果,大,4,,,,|", Csv(path))
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub FillRowsAndColumnsMatchesBothHeadersWhicheverIsLinkedFirst(ByVal columnHeaderFirst As Boolean)
        ' Source: headers X,Y in B1:C1, row keys p,q,p in A2:A4, data in B2:C4. Target: headers
        ' Y,X in F1:G1, row keys q,p in E2:E3, data in F2:G3. The first box on each side is left
        ' empty.
        Dim path As String = NewBook(",X,Y,,,Y,X" & vbCrLf & "p,1,2,,q,," & vbCrLf & "q,3,4,,p,," & vbCrLf & "p,5,6,,,,")
        m_form.ComboBox1.SelectedIndex = CInt(ATType.RC)
        m_form.ComboBox2.SelectedIndex = CInt(ATType.RC)
        Dim sb = Boxes(m_form.FrmMain.Panel1), db = Boxes(m_form.FrmMain.Panel2)
        Pick(sb(1), "B1:C1") : Pick(sb(2), "A2:A4") : Pick(sb(3), "B2:C4")
        Pick(db(1), "F1:G1") : Pick(db(2), "E2:E3") : Pick(db(3), "F2:G3")
        m_form.btns1_next.PerformClick()
        Dim s = Labels(m_form.FrmMain.Panel1), d = Labels(m_form.FrmMain.Panel2)
        If columnHeaderFirst Then Drag(s(1), d(1)) : Drag(s(0), d(0)) Else Drag(s(0), d(0)) : Drag(s(1), d(1))
        m_form.btns2_next.PerformClick()
        Fill()
        ' Row q takes Y=4 and X=3. Row p matches source rows 2 and 4, so Y joins 2 and 6 and X
        ' joins 1 and 5, and the writer quotes those cells because they contain a comma.
        Assert.Equal(",X,Y,,,Y,X|p,1,2,,q,4,3|q,3,4,,p,""2,6"",""1,5""|p,5,6,,,,|", Csv(path))
    End Sub

    <Fact>
    Public Sub FillRowsReadsMergedHeadersAsTheirFirstCellWhenAsked()
        Dim path As String = NewBook("a,,b,,b,a" & vbCrLf & "1,2,3,,,")
        m_form.ComboBox1.SelectedIndex = CInt(ATType.Row)
        m_form.ComboBox2.SelectedIndex = CInt(ATType.Row)
        Dim sb = Boxes(m_form.FrmMain.Panel1), db = Boxes(m_form.FrmMain.Panel2)
        Pick(sb(0), "A1:C1") : Pick(sb(1), "A2:C2") : Pick(db(0), "E1:F1") : Pick(db(1), "E2:F2")
        OpExcel.Instance.GetXlApp.ActiveWorkbook.ActiveSheet.Range("A1:B1").Merge()
        m_form.btns1_next.PerformClick()
        Drag(Labels(m_form.FrmMain.Panel1)(0), Labels(m_form.FrmMain.Panel2)(0))
        m_form.btns2_next.PerformClick()
        ' Unchecked, the blank B1 counts as its own header, so a matches column A alone: F2 gets 1
        ' and E2 gets b's 3.
        m_form.cb_mergeSame.Checked = False
        Fill()
        Assert.Equal("a,,b,,b,a|1,2,3,,3,1|", Csv(path))
        ' Checked, B1 reads as the merge's first cell a, so a matches columns A and B and F2
        ' becomes 1,2; this replaces the earlier result rather than adding to it.
        m_form.cb_mergeSame.Checked = True
        Fill()
        Assert.Equal("a,,b,,b,a|1,2,3,,3,""1,2""|", Csv(path))
    End Sub

    <Fact>
    Public Sub DemoLinksAutoRelateAndExit()
        Raise(m_form.LinkLabel1, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(m_form.LinkLabel1.Links(0)))
        Raise(m_form.LinkLabel2, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(m_form.LinkLabel2.Links(0)))
        Answer(Nothing, "OK")
        m_form.cb_autoRelateAct.Checked = True
        Assert.StartsWith("本功能未开放。", Seen.Last())
        Click(m_form.FlatArea3)
        Assert.True(m_form.IsDisposed)
    End Sub

    <Fact>
    Public Sub NextNamesTheTargetSideAndTheColumnFaultOfRowsAndColumnsLayout()
        NewBook("x")
        m_form.ComboBox2.SelectedIndex = CInt(ATType.RC)
        Dim s = Boxes(m_form.FrmMain.Panel1), d = Boxes(m_form.FrmMain.Panel2)
        Pick(s(0), "A1:A3") : Pick(s(1), "B1:B3")
        ' The target headers span three columns, F:H, but the data spans two, F:G; E3:E4 and rows
        ' 2 to 3 both count two rows, so only the column check fails, and the message names the
        ' target side.
        Pick(d(1), "F1:H1") : Pick(d(2), "E3:E4") : Pick(d(3), "F2:G3")
        Answer(Nothing, "OK")
        m_form.btns1_next.PerformClick()
        Assert.StartsWith("待填写区：条件和数据的列数不一样。", Seen.Last())
    End Sub
End Class
