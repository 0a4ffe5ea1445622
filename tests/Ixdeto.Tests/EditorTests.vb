''' <summary>
''' The editor's jobs, each run behind the expiry check through Form1, LotDoc and VBAGen as the
''' program joins them, with the Excel stand-in.
''' </summary>
Public Class EditorTests
    ''' <summary>
    ''' Base folder of the test run, which holds the Samples scripts and the LotVBA.Txt that a run
    ''' writes.
    ''' </summary>
    Private Shared ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory

    Private Function TempLot(Optional ByVal sample As String = Nothing) As String
        ' A fresh GUID name keeps tests off each other's files; with no sample, the path names a
        ' file that does not exist yet, to be written by the test or by a save.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".lot")
        If sample IsNot Nothing Then IO.File.Copy(IO.Path.Combine(Dir, "Samples", sample), path)
        Return path
    End Function

    <Fact>
    Public Sub StartLoadsTheGrammarIntoThePanelsAndOpensTheScriptGiven()
        ' A book is opened before the editor starts, so that its attach step finds Excel and
        ' reports it as connected.
        NewBook("")
        Using ed As New Editor(TempLot("sample2.lot"))
            Assert.Equal({"遍历", "判断"}, ed.Buttons(ed.Form.fl_frm))
            Assert.Contains("合并单元格区间", ed.Buttons(ed.Form.fl_op))
            Assert.Equal(5, ed.Buttons(ed.Form.fl_object).Count)
            Assert.Equal(5, ed.Buttons(ed.Form.fl_speicalObject).Count)
            Assert.Contains("的值", ed.Buttons(ed.Form.fl_attr))
            Assert.Contains("求余数", ed.Buttons(ed.Form.fl_cal))
            Assert.Equal("已连接至Excel.", ed.Form.Stat_Excel.Text)
            Assert.Equal(1, ed.Form.m_LotDoc.m_LotXmlFunList.Count)
            Assert.Contains(ed.Texts(), Function(t) t.Text = "Sheet1!A1")
            Assert.True(ed.Form.btn_VBA.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NewAsksWhereThenShowsAnEmptyScriptWithItsAddSlot()
        NewBook("")
        Using ed As New Editor()
            Dim path As String = TempLot()
            ' The save dialog that New opens is answered with the temp path, where the empty
            ' script is then written.
            Answer(path, "Save")
            ed.Form.ts_New.PerformClick()
            Assert.True(IO.File.Exists(path))
            Assert.Empty(ed.Form.m_LotDoc.m_LotXmlFunList)
            Assert.Equal("+", ed.Slot("Function").Text)
        End Using
    End Sub

    <Fact>
    Public Sub OpenShowsAScriptAndRefusesAFileOfAnotherFormat()
        NewBook("")
        Using ed As New Editor()
            Answer(TempLot("sample1.lot"), "Open")
            ed.Form.ts_Open.PerformClick()
            Assert.Contains(ed.Texts(), Function(t) t.Text = "当前单元格1")
            Dim bad As String = TempLot()
            ' This file carries Version 1.0.0 and nothing else, while a script with Version 1.0.1,
            ' written in a later test, is accepted.
            IO.File.WriteAllText(bad, "<?xml version=""1.0""?><Ixdeto><Version Value=""1.0.0"" /></Ixdeto>")
            Answer(bad, "Open")
            Answer(Nothing, "OK")
            ed.Form.打开ToolStripMenuItem1.PerformClick()
            Assert.StartsWith("未能识别本文件格式！", Seen.Last())
            Assert.Contains(ed.Texts(), Function(t) t.Text = "当前单元格1")
        End Using
    End Sub

    <Fact>
    Public Sub EditAddsAStepItsObjectsAndAnAttributeThroughTheFittingButtons()
        NewBook("")
        Dim path As String = TempLot()
        ' A LotDoc built with no form supplies the text of a new, empty script.
        IO.File.WriteAllText(path, New LotDoc(Nothing).GetNewLotFormatString())
        Using ed As New Editor(path)
            ' On the Function slot, the frame panel offers its two entries and the object panel is
            ' empty; the new step is then listed as step 1 with its parameters unfilled.
            ed.ClickText(ed.Slot("Function"))
            Assert.Equal({"遍历", "判断"}, ed.Buttons(ed.Form.fl_frm))
            Assert.Empty(ed.Buttons(ed.Form.fl_object))
            ed.ClickButton("设置")
            Assert.Equal({"1. 设置 - 参数未填写完整。"}, ed.Problems())

            ed.ClickText(ed.Texts().First(Function(t) t.Text = "设置"))
            ed.ClickText(ed.Slot("Object"))
            Assert.Equal(5, ed.Buttons(ed.Form.fl_speicalObject).Count)
            Assert.Empty(ed.Buttons(ed.Form.fl_frm))
            ' The cell dialog's answer A1:A3 comes out in the VBA as book!A1:A3, prefixed with the
            ' book's name.
            Answer("A1:A3", "OK")
            ed.ClickButton("单元格")

            ed.ClickText(ed.Slot("Attr"))
            Assert.Contains("的值", ed.Buttons(ed.Form.fl_attr))
            Assert.Empty(ed.Buttons(ed.Form.fl_cal))
            ed.ClickButton("的值")

            ed.ClickText(ed.Slot("Object"))
            ' The text typed for the text object becomes the quoted right-hand side of the
            ' generated assignment.
            Answer("多", "OK")
            ed.ClickButton("文本")

            Assert.Empty(ed.Problems())
            Dim err As String = ""
            Assert.Contains("Range(""book!A1:A3"").Value = ""多""", VBAGen.CreateVBACode(ed.Form.m_LotDoc.m_LotXmlFunList, err))
        End Using
    End Sub

    <Fact>
    Public Sub EditSetsChoicesTypesValuesDeletesAndTheProblemListFocusesABlock()
        NewBook("")
        Using ed As New Editor(TempLot("sample2.lot"))
            Dim judge As ShowFunction = ed.Form.m_LotDoc.m_LotXmlFunList(0)
            Dim combo = Descendants(ed.Form.main).OfType(Of HCombo).First()
            combo.SelectedItem = "小于"
            Assert.Equal("小于", judge.GetVarByName("判断类型").SetText)

            Dim ten = ed.Texts().First(Function(t) t.Text = "10")
            ' The clicked 10 block turns editable, and typing into it changes the value of 目标2's
            ' first object directly.
            ed.ClickText(ten)
            Assert.False(ten.ReadOnly)
            ten.Text = "20"
            Assert.Equal("20", judge.GetVarByName("目标2").varList(0).ObjectValue)

            ' The first click moves the focus to the block; the second one offers the buttons.
            ed.ClickText(ten)
            ed.ClickButton("空单元格")
            ' Clicking the empty-cell button here narrows the comparison choices to two and leaves
            ' the step with mismatched parameter types.
            Assert.Equal({"是", "不是"}, combo.Items.Cast(Of String))
            Assert.StartsWith("1. 判断 - 参数类型不匹配。", ed.Problems().Single())

            ' Selecting a problem row marks its step by turning the step's frame LemonChiffon.
            ed.Form.ListView1.Items(0).Selected = True
            Assert.Equal(Drawing.Color.LemonChiffon, CType(judge.ctlFrm, Control).BackColor)

            Dim value = judge.GetVarByName("目标1").varList(1)
            Answer(Nothing, "OK")
            ' Each value's frame holds exactly one mini button, and the OK answers the box the
            ' deletion shows; removing 目标1's second value leaves one value and clears the
            ' mismatch.
            ed.Form.HMiniBtn_MouseClick(Descendants(CType(value.ctlFrm, Control)).OfType(Of HMiniButton).Single(), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.Single(judge.GetVarByName("目标1").varList)
            Assert.Empty(ed.Problems())

            Answer(Nothing, "OK")
            ' The one mini button directly in the step's frame removes the whole step, its combo
            ' included.
            ed.Form.HMiniBtn_MouseClick(CType(judge.ctlFrm, Control).Controls.OfType(Of HMiniButton).Single(), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.Empty(ed.Form.m_LotDoc.m_LotXmlFunList)
            Assert.Empty(Descendants(ed.Form.main).OfType(Of HCombo))
        End Using
    End Sub

    <Fact>
    Public Sub EditParametersOfAnAttributeAndOfAScriptFromTheProblemListToTheVba()
        NewBook("")
        Dim path As String = TempLot()
        ' Two 设置 steps: the first sets B1 to characters N to M of A1, with N left empty and M = 5;
        ' the second sets a bare 的值 attribute to the numbers 4 and 9.
        IO.File.WriteAllText(path, "<?xml version=""1.0"" encoding=""utf-8""?><Ixdeto><Version Value=""1.0.1"" /><Function Name=""设置"" ID=""9-1"">" &
            "<Var Name=""目标1"" AcceptType=""Object"" ID=""9-2""><Object Name=""单元格"" Type=""Range"" ID=""9-3"">Sheet1!B1</Object><Attr Name=""的值"" Type=""Variant"" ID=""9-4"" /></Var>" &
            "<Var Name=""目标2"" AcceptType=""Object"" ID=""9-5""><Object Name=""单元格"" Type=""Range"" ID=""9-6"">Sheet1!A1</Object><Attr Name=""的值"" Type=""Variant"" ID=""9-7"" />" &
            "<Attr Name=""的第N到第M个字符"" Type=""String"" ID=""9-8""><Var Name=""目标1"" AcceptType=""Number"" ID=""9-9"" />" &
            "<Var Name=""目标2"" AcceptType=""Number"" ID=""9-10""><Object Name=""数字"" Type=""Number"" ID=""9-11"">5</Object></Var></Attr></Var></Function>" &
            "<Function Name=""设置"" ID=""8-1""><Var Name=""目标1"" AcceptType=""Object"" ID=""8-2""><Attr Name=""的值"" Type=""Variant"" ID=""8-3"" /></Var>" &
            "<Var Name=""目标2"" AcceptType=""Object"" ID=""8-4""><Object Name=""数字"" Type=""Number"" ID=""8-5"">4</Object><Object Name=""数字"" Type=""Number"" ID=""8-6"">9</Object></Var></Function></Ixdeto>")
        Using ed As New Editor(path)
            Dim chars As ShowObjectAttr = ed.Form.m_LotDoc.GetItem_ByID("9-8")
            ' Selecting the row for the unfilled N parameter gives that attribute's panel a single
            ' border.
            ed.Form.ListView1.Items(ed.Problems().FindIndex(Function(p) p.Contains("的第N到第M个字符 - 参数未填写完整。"))).Selected = True
            Assert.Equal(BorderStyle.FixedSingle, CType(chars.ctlFrm, Panel).BorderStyle)
            ' Here the first Object add-slot is N's, so the 3 answered goes there.
            ed.ClickText(ed.Slot("Object"))
            Answer("3", "OK")
            ed.ClickButton("数字")
            Dim err As String = ""
            ' Characters 3 to 5 become mid with start 3 and length (5)-(3)+1 = 3.
            Assert.Contains("Range(""Sheet1!B1"").Value = mid(Range(""Sheet1!A1"").Value,3,(5)-(3)+1)", VBAGen.CreateVBACode(ed.Form.m_LotDoc.m_LotXmlFunList, err))

            Dim second As ShowFunction = ed.Form.m_LotDoc.m_LotXmlFunList(1)
            Dim nine = ed.Texts().First(Function(t) t.Text = "9")
            ' After the two clicks, the new number 5 replaces 9 rather than being added next to
            ' it.
            ed.ClickText(nine)
            ed.ClickText(nine)
            Answer("5", "OK")
            ed.ClickButton("数字")
            Assert.Equal({"4", "5"}, second.GetVarByName("目标2").varList.Select(Function(o) o.ObjectValue))

            Dim target = second.GetVarByName("目标1")
            Answer(Nothing, "OK")
            ' Deleting the attribute empties 目标1 and resets the slot's recorded main-body type to
            ' an empty string.
            ed.Form.HMiniBtn_MouseClick(Descendants(CType(target.varList(0).ctlFrm, Control)).OfType(Of HMiniButton).Single(), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.Empty(target.varList)
            Assert.Equal("", CType(target.ctl, HText).m_AttrMainBodyType)
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheScriptThatReopensWithTheSameBlocks()
        NewBook("")
        Dim path As String = TempLot("sample2.lot")
        Using ed As New Editor(path)
            Descendants(ed.Form.main).OfType(Of HCombo).First().SelectedItem = "不是"
            ed.Form.ts_Save.PerformClick()
        End Using
        Using ed As New Editor(path)
            Assert.Equal("不是", Descendants(ed.Form.main).OfType(Of HCombo).First().Text)
            ' 16 counts the blocks that are not add-slots; the reloaded script must show the same
            ' number.
            Assert.Equal(16, ed.Texts().Where(Function(t) t.m_Action <> HText_Action.Add).Count())
        End Using
    End Sub

    <Fact>
    Public Sub ReparseReloadsCloseClearsAndReparseWithoutAScriptSaysSo()
        NewBook("")
        Dim path As String = TempLot("sample1.lot")
        Using ed As New Editor(path)
            ' The open file is overwritten on disk with sample2.lot, so the reparse has to read
            ' the file again to show 判断 as the first step.
            IO.File.Copy(IO.Path.Combine(Dir, "Samples", "sample2.lot"), path, True)
            ed.Form.重新解析ToolStripMenuItem.PerformClick()
            Assert.Equal("判断", ed.Form.m_LotDoc.m_LotXmlFunList(0).m_Name)
            ed.Form.关闭ToolStripMenuItem.PerformClick()
            Assert.Empty(ed.Form.main.Controls)
            Assert.False(ed.Form.btn_Pharse.Enabled)
            Answer(Nothing, "OK")
            ' After Close the button is disabled, and PerformClick does nothing on a disabled
            ' button, so OnClick is raised directly to reach the handler's own message about
            ' having no script.
            Raise(ed.Form.btn_Pharse, "OnClick", EventArgs.Empty)
            Assert.StartsWith("Lot文件未打开.", Seen.Last())
        End Using
    End Sub

    <Fact>
    Public Sub GenerateVbaRefusesWithProblemsElseWritesTheCode()
        NewBook("")
        Using ed As New Editor(TempLot("sample1.lot"))
            Dim vba As String = TempLot()
            Answer(vba, "Save")
            ed.Form.生成VBAToolStripMenuItem.PerformClick()
            Dim err As String = ""
            Assert.Equal(VBAGen.CreateVBACode(ed.Form.m_LotDoc.m_LotXmlFunList, err), IO.File.ReadAllText(vba))
            ' Slot index 1 is a second Function add-slot; the 设置 step placed there stays unfilled,
            ' so VBA generation is refused.
            ed.ClickText(ed.Slot("Function", 1))
            ed.ClickButton("设置")
            Answer(Nothing, "OK")
            ed.Form.btn_VBA.PerformClick()
            Assert.StartsWith("生成发生错误！", Seen.Last())
        End Using
    End Sub

    <Fact>
    Public Sub RunNeedsExcelThenHandsTheMacroOverAndUndoRestoresTheSheet()
        ' The trailing empty field is not stored, so the book holds 5 in A1 alone.
        Dim book As String = NewBook("5,")
        Using ed As New Editor(TempLot("sample2.lot"))
            Dim xl = OpExcel.Instance.GetXlApp
            ' Clearing OpExcel's private m_xlApp through reflection makes the editor see no
            ' attached Excel.
            GetType(OpExcel).GetField("m_xlApp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(OpExcel.Instance, Nothing)
            Answer(Nothing, "OK")
            ed.Form.btn_Exec.PerformClick()
            Assert.StartsWith("Excel文件未打开！", Seen.Last())
            ed.Form.btn_attachExcel.PerformClick()
            Assert.Equal("已连接至Excel.", ed.Form.Stat_Excel.Text)

            xl = OpExcel.Instance.GetXlApp
            ed.Form.执行ToolStripMenuItem.PerformClick()
            Assert.Equal("已执行代码.", ed.Form.TxtStat.Text)
            ' The run calls the macro Ixdeto_Main, leaves no VBA component in the book, and leaves
            ' the generated code in LotVBA.Txt under the base folder.
            Assert.Equal({"Ixdeto_Main"}, xl.RanMacros)
            Assert.Empty(xl.ActiveWorkbook.VBProject.VBComponents)
            Dim err As String = ""
            Assert.Equal(VBAGen.CreateVBACode(ed.Form.m_LotDoc.m_LotXmlFunList, err), IO.File.ReadAllText(IO.Path.Combine(Dir, "LotVBA.Txt")))
            ' Running first keeps a backup: a hidden second sheet that holds A1's 5.
            Dim bak = xl.ActiveWorkbook.Worksheets(2)
            Assert.Equal(Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden, bak.Visible)
            Assert.Equal("5", bak.Range("A1").Value)

            xl.ActiveWorkbook.ActiveSheet.Range("B1").Value = "大"
            Assert.True(ed.Form.btn_Undo.Enabled)
            ed.Form.btn_Undo.PerformClick()
            ' Undo restores the sheet from the backup and rewrites the book file, leaving only
            ' A1's 5 and a CRLF, so B1's text is gone; the backup sheet is removed and Undo turns
            ' off.
            Assert.Equal("5" & vbCrLf, IO.File.ReadAllText(book))
            Assert.Single(xl.ActiveWorkbook.Worksheets)
            Assert.False(ed.Form.btn_Undo.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ExamplesHelpAboutAndClosingDropsTheBackups()
        NewBook("1")
        Using ed As New Editor()
            ed.Form.例子1ToolStripMenuItem.PerformClick()
            Assert.Equal("遍历", ed.Form.m_LotDoc.m_LotXmlFunList(0).m_Name)
            ed.Form.例子2ToolStripMenuItem.PerformClick()
            Assert.Equal("判断", ed.Form.m_LotDoc.m_LotXmlFunList(0).m_Name)
            ed.Form.查看帮助文档ToolStripMenuItem.PerformClick()
            ed.Form.关于方方格子ToolStripMenuItem.PerformClick()
            Dim about = Application.OpenForms.OfType(Of About).Single()
            Assert.True(about.Visible)
            about.Close()

            ' Running with an example loaded adds the backup sheet, which the form's closing
            ' removes.
            ed.Form.btn_Exec.PerformClick()
            Dim xl = OpExcel.Instance.GetXlApp
            Assert.Equal(2, xl.ActiveWorkbook.Worksheets.Count)
            ' Raising OnFormClosing runs the closing handler without closing the form, which the
            ' Using block still disposes.
            Raise(ed.Form, "OnFormClosing", New FormClosingEventArgs(CloseReason.UserClosing, False))
            Assert.Single(xl.ActiveWorkbook.Worksheets)
        End Using
    End Sub
End Class
