''' <summary>
''' The rules the editor's jobs rest on: reading the grammar, reading and saving scripts, the loop
''' objects a position may use, and the VBA built for loops, conditions and attributes.
''' </summary>
Public Class RulesTests
    ''' <summary>
    ''' Base directory of the test run; the grammar file and the Samples folder are both resolved
    ''' against it.
    ''' </summary>
    Private Shared ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' Copies the named sample to a new temp file so that saving never alters the sample, hands
    ''' that path back through the ByRef argument, then loads the grammar and after it the copied
    ''' script.
    ''' </summary>
    Private Function Load(ByVal sample As String, Optional ByRef path As String = Nothing) As LotDoc
        ' A GUID in "N" format gives each call its own file name, so File.Copy never meets an
        ' existing target.
        path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".lot")
        IO.File.Copy(IO.Path.Combine(Dir, "Samples", sample), path)
        Dim doc As New LotDoc(Nothing)
        doc.SetGrammarXmlPath(IO.Path.Combine(Dir, "Microsoft.NetFrame.DataFormat3.dll"))
        doc.LoadGrammar()
        doc.SetLotXmlPath(path)
        doc.LoadLotXml()
        Return doc
    End Function

    <Fact>
    Public Sub GrammarReadsEverySectionWithItsVarsLimitsChecksAndMainBodies()
        Dim dic As New Dictionary(Of String, GrmItem)
        Dim file As String = IO.Path.Combine(Dir, "Microsoft.NetFrame.DataFormat3.dll")
        ' ReadGrammar fills the passed dictionary keyed by item name; the assertions below look
        ' items up by those names.
        Grammar.ReadGrammar(file, dic)
        Assert.Equal({"框架", "操作", "对象", "特殊对象", "属性", "运算"}, dic.Values.Select(Function(g) g.m_BigTypeCn).Distinct())
        Dim judge As GrmItem = dic("判断")
        Assert.Equal({"目标1", "判断类型", "目标2", "成立动作", "不成立动作"}, judge.m_Vars.Select(Function(v) v.m_Name))
        ' The name carries surrounding spaces, so this passes only if GetGrmVar tolerates them.
        Assert.Equal(8, Grammar.GetGrmVar(judge, " 判断类型 ").m_Accepts.Count)
        ' A variable with no accept list holds Nothing rather than an empty list.
        Assert.Null(Grammar.GetGrmVar(judge, "目标1").m_Accepts)
        Assert.Equal({"目标2"}, judge.m_Limits(0).baseNames)
        Assert.Equal({"Express"}, judge.m_Limits(0).baseTypes)
        Assert.Equal("判断类型", judge.m_Limits(0).rule.m_Name)
        Assert.Equal({"是", "不是"}, judge.m_Limits(0).rule.m_Accepts)
        Assert.Equal({"Range", "Express"}, judge.m_Checks(0).ckTypes)
        Assert.Equal("的值", dic("的值").m_Strs)
        Assert.Equal({"Variant", "String"}, dic("的前N个字符").m_MainBodyTypes)
        Assert.Equal(8, dic("遍历").m_LimitAttrs(0).attrs.Count)
        ' Reading into the already filled dictionary throws ArgumentException, as adding a
        ' duplicate key to a Dictionary does.
        Assert.Throws(Of ArgumentException)(Sub() Grammar.ReadGrammar(file, dic))
    End Sub

    <Fact>
    Public Sub ScriptsReadAndSaveBackToTheSameStepsIdsAndLoops()
        Dim path As String = Nothing
        Dim doc As LotDoc = Load("sample1.lot", path)
        ' Single throws unless the sample holds exactly one top-level step, the loop.
        Dim loopStep As ShowFunction = doc.m_LotXmlFunList.Single()
        Assert.Equal("1", loopStep.m_TravelID)
        ' Loading the script adds the loop's numbered variables to the grammar dictionary as
        ' dynamic entries.
        Assert.True(doc.m_GrmDic("当前单元格1").bDynamic)
        Assert.Equal("Number", doc.m_GrmDic("当前次数1").m_Type)
        Dim inner As ShowFunction = loopStep.GetVarByName("动作").funList.Single()
        Assert.Equal(1, inner.m_nDeep)
        Assert.Equal({"设置", "为"}, inner.itemList.Where(Function(i) i.m_ItemClass = shItemClass.Info).Select(Function(i) i.InfoText))
        ' GetItem_ByID reaches steps nested inside a loop body, not just top-level ones.
        Assert.Same(inner, doc.GetItem_ByID("1-6"))
        Dim err As String = ""
        ' The VBA built before saving must equal the VBA built after saving and reloading; this
        ' compares behaviour rather than raw XML.
        Dim before As String = VBAGen.CreateVBACode(doc.m_LotXmlFunList, err)
        doc.SaveToXml()
        doc.LoadLotXml()
        Assert.Equal(before, VBAGen.CreateVBACode(doc.m_LotXmlFunList, err))
        ' The saved file must still carry the id "1-11", so ids survive the save.
        Assert.Equal("ID=""1-11""", Text.RegularExpressions.Regex.Match(IO.File.ReadAllText(path), "ID=""1-11""").Value)
    End Sub

    <Fact>
    Public Sub LoopObjectsAreOfferedOnlyInsideTheirLoop()
        Dim doc As LotDoc = Load("sample1.lot")
        Dim inside As New List(Of String), target As New List(Of String)
        ' "1-11" lies inside loop 1, so the search returns True and collects "1"; for "1-3"
        ' nothing is collected.
        Assert.True(doc.SearchTravelID(inside, "1-11"))
        doc.SearchTravelID(target, "1-3")
        Assert.Equal({"1"}, inside)
        Assert.Empty(target)
    End Sub

    <Fact>
    Public Sub NewIdsStayFreshOverManyCallsInAFewSeconds()
        Dim ids As New MagID
        ' 1500 ids are generated back to back; none may be empty and all must be distinct.
        Dim got As List(Of String) = Enumerable.Range(1, 1500).Select(Function(i) ids.GenID).ToList()
        Assert.DoesNotContain("", got)
        Assert.Equal(got.Count, got.Distinct().Count())
    End Sub

    <Fact>
    Public Sub VbaForALoopNumbersItsVariablesAndIndentsItsBody()
        Dim err As String = ""
        Dim vba As String = VBAGen.CreateVBACode(Load("sample1.lot").m_LotXmlFunList, err)
        Assert.Equal("", err)
        ' The match is exact, including trailing spaces and the tab before the blank body line:
        ' the counter is a Long, reset to 0 and incremented first in the one-tab-indented body.
        Assert.Equal("'本函数由Lotex自动生成 - 示例软件团队" & vbCrLf & vbCrLf & "Public Sub Ixdeto_Main()" & vbCrLf & "On Error Resume Next " & vbCrLf &
                     "Dim 当前次数1 As Long  ,当前单元格1 As Range" & vbCrLf & "当前次数1=0" & vbCrLf & vbCrLf &
                     "For Each 当前单元格1 In Range(""Sheet1!A1:A10"").Cells  " & vbCrLf & vbTab & "当前次数1=当前次数1+1" & vbCrLf &
                     vbTab & "当前单元格1.Value = 当前次数1 " & vbCrLf & vbTab & " " & vbCrLf & "Next " & vbCrLf & vbCrLf & "End Sub", vba)
    End Sub

    <Fact>
    Public Sub VbaForAConditionComparesAttributesAndFillsBothBranches()
        Dim err As String = ""
        Dim doc As LotDoc = Load("sample2.lot")
        Dim vba As String = VBAGen.CreateVBACode(doc.m_LotXmlFunList, err)
        Assert.Contains("If Range(""Sheet1!A1"").Value>10 Then " & vbCrLf & vbTab & "Range(""Sheet1!B1"").Value = ""大"" " & vbCrLf & vbTab & vbCrLf &
                        "Else" & vbCrLf & vbTab & "Range(""Sheet1!B1"").Value = ""小"" " & vbCrLf & vbTab & vbCrLf & "End if", vba)
        ' Setting item 2-5 to the text-not-contained comparison turns the condition into an Instr
        ' test against 0.
        doc.SetValue_ByID("2-5", "不包含文本")
        Assert.Contains("If Instr(Range(""Sheet1!A1"").Value,10) <= 0 Then ", VBAGen.CreateVBACode(doc.m_LotXmlFunList, err))
    End Sub

    <Fact>
    Public Sub VbaRefusesALoopOverAValueAndStopsAtTheFirstFault()
        Dim doc As LotDoc = Load("sample1.lot")
        Dim target As ShowFunctionItem = doc.GetItem_ByID("1-2")
        ' Adds a value attribute to the loop target, so the target is no longer a cell.
        target.varList.Add(New ShowObjectAttr With {.m_Name = "的值", .ObjectOrAttr = "Attr", .m_DataType = GrmIType.tVariant, .itemList = New List(Of ShowObjectAttrItem)})
        Dim err As String = ""
        Dim vba As String = VBAGen.CreateVBACode(doc.m_LotXmlFunList, err)
        ' The error names the offending attribute in parentheses, and no For Each is emitted.
        Assert.Equal("遍历目标只能为单元格类型！ (的值)", err)
        Assert.DoesNotContain("For Each", vba)
    End Sub
End Class
