' Loads an Ixdeto lot XML into an in-memory tree of steps, checks each step and Attr against a
' grammar dictionary, builds the WinForms controls that show the tree on Form1, applies edits from
' those controls back to the tree, and writes the tree back to the same file. LoadGrammar must run
' before LoadLotXml, because parsing looks up every step and Attr name in m_GrmDic. Every node
' carries an ID registered with m_MagID. Edits find nodes by ID through GetItem_ByID and then
' climb parent links. Steps that carry a loop ID also add two grammar entries for that loop.
Imports System.Xml
Imports System.Text.RegularExpressions
Partial Public Class LotDoc

    ''' <summary>
    ''' Grammar entries keyed by item name. LoadGrammar fills it and AddGrmItem_ForEach adds to it
    ''' for loop steps. Only LoadGrammar clears it, so loop entries from an earlier lot remain until
    ''' the grammar is reloaded.
    ''' </summary>
    Public m_GrmDic As New Dictionary(Of String, GrmItem)
    ''' <summary>
    ''' Top-level steps in file order. Nested steps live in the funList of a Function-typed item
    ''' instead. Parent links run from step to item to nested step, and from item to Object or Attr,
    ''' then to Attr item, then to further Object or Attr entries.
    ''' </summary>
    Public m_LotXmlFunList As New List(Of ShowFunction)
    ''' <summary>
    ''' Every ID read while parsing is registered here with AddID, and IDs for newly added nodes
    ''' come from GenID. It is cleared at the start of each parse but not by CloseLotXml.
    ''' </summary>
    Private m_MagID As New MagID
    ''' <summary>
    ''' Detects loop IDs on Function nodes and issues new ones through GenTravelID for loop steps
    ''' built by Xml_MemFunction. It is cleared together with m_MagID on each parse.
    ''' </summary>
    Private m_MagTravelID As New MagTravelID
    Public m_LotXmlFilePath As String = ""
    Public m_GrmXmlFilePath As String = ""
    ''' <summary>
    ''' Supplies the main flow panel that holds the top-level step frames, and the ToolTip used for
    ''' Attr text boxes.
    ''' </summary>
    Private m_Form As Form1 = Nothing

    Public Sub New(ByRef form As Form1)
        m_Form = form
    End Sub

    ''' <summary>
    ''' Only stores the path. Nothing is read until LoadGrammar or LoadLotXml runs.
    ''' </summary>
    Public Function SetGrammarXmlPath(ByVal GrmXmlFilePath As String)
        m_GrmXmlFilePath = GrmXmlFilePath
    End Function
    Public Function SetLotXmlPath(ByVal LotXmlFilePath As String)
        m_LotXmlFilePath = LotXmlFilePath
    End Function

    ''' <summary>
    ''' Rebuilds the grammar from m_GrmXmlFilePath. Clearing it also drops loop entries, so a lot
    ''' that is already loaded should be parsed again afterwards. Its parse indexes m_GrmDic by name
    ''' and raises KeyNotFoundException for a step or Attr name the grammar lacks.
    ''' </summary>
    Public Function LoadGrammar()
        m_GrmDic.Clear()
        Grammar.ReadGrammar(m_GrmXmlFilePath, m_GrmDic)
    End Function
    ''' <summary>
    ''' Replaces the in-memory steps with those parsed from m_LotXmlFilePath. No controls are built
    ''' here; CreateAllCtls and ShowAllCtls do that.
    ''' </summary>
    Public Function LoadLotXml()
        m_LotXmlFunList.Clear()
        PharseLotXml()
    End Function
    ''' <summary>
    ''' Drops only the steps and the path. m_GrmDic, the registered IDs and any controls already
    ''' placed on the form are left as they are.
    ''' </summary>
    Public Function CloseLotXml()
        m_LotXmlFunList.Clear()
        m_LotXmlFilePath = ""
    End Function

    ''' <summary>
    ''' 是否合法格式的Lot文件
    ''' </summary>
    ''' <returns></returns>
    Public Function isLegalFormat() As Boolean
        ' Any exception, such as a missing file or malformed XML, jumps to ERR_HANDLE and yields
        ' False. The file needs an /Ixdeto root with a Version child whose Value is exactly 1.0.1.
        ' For example, Value="1.0.2" or a Version with no Value returns False. Steps are not
        ' checked here.
        On Error GoTo ERR_HANDLE
        Dim xmlDoc As New XmlDocument()
        ' With no resolver set, a DOCTYPE in the file cannot make Load fetch external DTDs or
        ' entities. The same setting is used before each Load of the lot file.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(m_LotXmlFilePath)
        If xmlDoc.SelectSingleNode("/Ixdeto/Version") Is Nothing Then
            Return False
        End If
        If xmlDoc.SelectSingleNode("/Ixdeto/Version").Attributes("Value") Is Nothing Then
            Return False
        End If
        If xmlDoc.SelectSingleNode("/Ixdeto/Version").Attributes("Value").Value.ToString() <> "1.0.1" Then
            Return False
        End If
        Return True
ERR_HANDLE:
        Return False
    End Function
    ''' <summary>
    ''' 返回新lot文件的内容
    ''' </summary>
    ''' <returns></returns>
    Public Function GetNewLotFormatString() As String
        Dim ret As String = ""

        ' The Version value matches what isLegalFormat requires. A file written from this string
        ' therefore passes that check and parses to an empty step list.
        ret = "<?xml version=""1.0"" encoding=""gb2312""?><Ixdeto><Version Value=""1.0.1"" /></Ixdeto>"

        Return ret
    End Function
    Private Function PharseLotXml()
        Dim xmlDoc As New XmlDocument()
        Dim tmpNode As XmlNode
        Dim funXmlNode As XmlNode
        Dim i As Integer

        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(m_LotXmlFilePath)

        ' Both registries are cleared before reading, so they hold only what this file contains.
        ' Every node parsed below registers its ID again.
        m_MagID.Clear()
        m_MagTravelID.Clear()

        tmpNode = xmlDoc.SelectSingleNode("/Ixdeto")
        ' A file with no /Ixdeto root throws here, because tmpNode is Nothing. Only Function
        ' children of the root become steps, and the Version element is ignored.
        Dim funXmlNodeList As XmlNodeList = tmpNode.ChildNodes
        For i = 0 To funXmlNodeList.Count - 1
            funXmlNode = funXmlNodeList.Item(i)
            If funXmlNode.NodeType = XmlNodeType.Comment Then
                Continue For
            End If

            If funXmlNode.Name = "Function" Then
                Dim shFun As New ShowFunction
                ' Top-level steps have no parent and depth 0. FunList_DeleteFunction uses the
                ' Nothing parent to pick the top-level list, and ReverseSearchTravelID stops
                ' climbing there.
                shFun.parent = Nothing
                PharseLotXml_Function(funXmlNode, shFun, 0)
                m_LotXmlFunList.Add(shFun)
            End If
        Next
        funXmlNodeList = Nothing
        funXmlNode = Nothing
    End Function
    ''' <summary>
    ''' Fills shFun in two passes. First, the grammar template for the step name lays out the items
    ''' in order, as Info text pieces or Var parameters. Then each Var child of the XML node is
    ''' matched by Name to one of those items and supplies its ID and content. The grammar therefore
    ''' fixes which items exist and their order. An XML Var with no matching item is skipped, and an
    ''' item with no XML Var gets no VarID.
    ''' </summary>
    Private Function PharseLotXml_Function(ByVal FunXmlNode As XmlNode, ByRef shFun As ShowFunction, ByVal deep As Integer)

        Dim FunNodeName As String
        Dim sp() As String
        Dim typeName As String

        If FunXmlNode.NodeType = XmlNodeType.Comment Then
            Return 0
        End If


        ' Name and ID attributes are required. If one is absent, Attributes(...) returns Nothing
        ' and reading Value throws.
        shFun.m_Name = FunXmlNode.Attributes("Name").Value
        shFun.m_bSelected = False
        shFun.m_ID = FunXmlNode.Attributes("ID").Value
        m_MagID.AddID(shFun.m_ID)
        shFun.itemList = New List(Of ShowFunctionItem)
        shFun.m_nDeep = deep


        Dim travelID As Integer
        ' A positive result marks a loop step. Its two loop grammar entries are added as soon as
        ' the step is parsed, keyed by names DealForEachVars derives from the loop ID. Meeting the
        ' same loop ID again adds nothing.
        travelID = m_MagTravelID.DetectTravelID(FunXmlNode)
        If travelID > 0 Then
            shFun.m_TravelID = travelID.ToString()
            AddGrmItem_ForEach(m_GrmDic, shFun.m_TravelID)
        Else
            shFun.m_TravelID = ""
        End If


        Dim grmItem As GrmItem
        ' A step name absent from the grammar raises KeyNotFoundException here and aborts the
        ' whole load.
        grmItem = m_GrmDic(shFun.m_Name)

        ' Splitting on either bracket turns a template such as "Copy [Source] to [Target]" into
        ' "Copy ", "Source", " to ", "Target" and a trailing "". The empty piece is dropped below.
        ' Source and Target become Var items when GetGrmVar returns a var for them. The other
        ' pieces stay as Info text, spaces included. A bracketed word GetGrmVar does not know also
        ' becomes Info.
        sp = Regex.Split(grmItem.m_Strs.Trim, "[\[\]]")

        For Each typeName In sp
            If (typeName.Trim.Length = 0) Then
                Continue For
            End If

            Dim sItem As New ShowFunctionItem
            sItem.parent = shFun

            Dim grmVar As GrmVar
            grmVar = Grammar.GetGrmVar(grmItem, typeName)
            If (Not grmVar Is Nothing) Then

                sItem.m_Name = grmVar.m_Name
                sItem.m_ItemClass = shItemClass.Var
                sItem.m_VarType = Grammar.StringToGrmIType(grmVar.m_AcceptType)
            Else
                sItem.m_Name = ""
                sItem.m_ItemClass = shItemClass.Info
                sItem.m_VarType = GrmIType.tNone
                sItem.InfoText = typeName

            End If
            ' Only Var items can reach tSet, because Info items get tNone, so grmVar is not
            ' Nothing here. The allowed choices are copied into a new list for each item.
            If sItem.m_VarType = GrmIType.tSet Then
                sItem.setList = New List(Of String)

                If Not grmVar.m_Accepts Is Nothing Then
                    For Each setItem As String In grmVar.m_Accepts
                        sItem.setList.Add(setItem)
                    Next
                End If

            End If

            shFun.itemList.Add(sItem)

        Next


        For Each xmlChildNode As XmlNode In FunXmlNode.ChildNodes
            If xmlChildNode.Name = "Var" Then
                FunNodeName = xmlChildNode.Attributes("Name").Value
                typeName = xmlChildNode.Attributes("AcceptType").Value

                ' The first item with that name is used. A Var whose Name is not in the template
                ' is ignored together with everything inside it.
                Dim shFunItem As ShowFunctionItem = SearchItemList(shFun.itemList, FunNodeName)
                If shFunItem Is Nothing Then
                    Continue For
                End If

                shFunItem.m_VarID = xmlChildNode.Attributes("ID").Value
                m_MagID.AddID(shFunItem.m_VarID)

                ' A Var's content is read by its grammar type. A set keeps its inner text as the
                ' chosen value. A Function var holds nested Function elements parsed one level
                ' deeper. Every other type holds Object or Attr children.
                If shFunItem.m_VarType = GrmIType.tSet Then
                    shFunItem.SetText = xmlChildNode.InnerText
                End If

                If shFunItem.m_VarType = GrmIType.tFunction Then
                    shFunItem.funList = New List(Of ShowFunction)
                    For Each oChildFun As XmlNode In xmlChildNode.ChildNodes
                        If oChildFun.NodeType <> XmlNodeType.Comment Then
                            Dim shFunChild As New ShowFunction
                            shFunChild.parent = shFunItem
                            ' A child step's parent is the parameter item, not the enclosing step.
                            ' Walking parent links from a nested step therefore reaches the
                            ' enclosing step through that item.
                            PharseLotXml_Function(oChildFun, shFunChild, deep + 1)
                            shFunItem.funList.Add(shFunChild)
                        End If
                    Next
                End If

                If Not (shFunItem.m_VarType = GrmIType.tSet) And Not (shFunItem.m_VarType = GrmIType.tFunction) Then
                    PharseLotXml_ObjAttr_All(xmlChildNode, shFunItem)
                End If
            End If
        Next


    End Function
    ''' <summary>
    ''' Parses every child of a Var node into ShowObjectAttr entries and appends them to the item's
    ''' varList. An empty Var sets varList to Nothing rather than an empty list, and the lookup and
    ''' save code treat Nothing as no entries. An existing list is appended to, not replaced.
    ''' </summary>
    Private Function PharseLotXml_ObjAttr_All(ByVal ObjAttrParaentXmlNode As XmlNode, ByRef shFunItem As ShowFunctionItem)
        If ObjAttrParaentXmlNode.NodeType = XmlNodeType.Comment Then
            Return 0
        End If

        If Not ObjAttrParaentXmlNode.HasChildNodes Then
            shFunItem.varList = Nothing
            Return 0
        End If

        If shFunItem.varList Is Nothing Then
            shFunItem.varList = New List(Of ShowObjectAttr)
        End If
        For Each xmlChildNode As XmlNode In ObjAttrParaentXmlNode.ChildNodes
            Dim shVar As New ShowObjectAttr
            shVar.parent = shFunItem
            PharseLotXml_ObjAttr(xmlChildNode, shVar)
            shFunItem.varList.Add(shVar)
        Next

    End Function
    ''' <summary>
    ''' This overload serves Attr items and is picked by the item's type. It follows the same steps,
    ''' with each new entry's parent set to the Attr item.
    ''' </summary>
    Private Function PharseLotXml_ObjAttr_All(ByVal ObjAttrParaentXmlNode As XmlNode, ByRef shObjectAttrItem As ShowObjectAttrItem)
        If ObjAttrParaentXmlNode.NodeType = XmlNodeType.Comment Then
            Return 0
        End If

        If Not ObjAttrParaentXmlNode.HasChildNodes Then
            shObjectAttrItem.varList = Nothing
            Return 0
        End If

        If shObjectAttrItem.varList Is Nothing Then
            shObjectAttrItem.varList = New List(Of ShowObjectAttr)
        End If
        For Each xmlChildNode As XmlNode In ObjAttrParaentXmlNode.ChildNodes
            Dim shVar As New ShowObjectAttr
            shVar.parent = shObjectAttrItem
            PharseLotXml_ObjAttr(xmlChildNode, shVar)
            shObjectAttrItem.varList.Add(shVar)
        Next

    End Function
    ''' <summary>
    ''' Dispatches on element name. Any name other than Object or Attr leaves shObjectAttr
    ''' untouched.
    ''' </summary>
    Private Function PharseLotXml_ObjAttr(ByVal ObjAttrXmlNode As XmlNode, ByRef shObjectAttr As ShowObjectAttr)
        If ObjAttrXmlNode.NodeType = XmlNodeType.Comment Then
            Return 0
        End If

        If ObjAttrXmlNode.Name = "Object" Then
            PharseLotXml_Obj(ObjAttrXmlNode, shObjectAttr)
        Else
            If ObjAttrXmlNode.Name = "Attr" Then
                PharseLotXml_Attr(ObjAttrXmlNode, shObjectAttr)
            End If
        End If
    End Function

    ''' <summary>
    ''' 分析Lot文件中的一部分表示Object的内容，将其转化位ShowFunctionItem格式的数据
    ''' </summary>
    ''' <param name="ObjAttrXmlNode">要分析的节点</param>
    ''' <param name="shObjectAttr">被写入的ShowObjectAttr（所写入的被填充，不是新生成的ShowObjectAttr）</param>
    ''' <remarks></remarks>
    Private Function PharseLotXml_Obj(ByVal ObjAttrXmlNode As XmlNode, ByRef shObjectAttr As ShowObjectAttr)

        If ObjAttrXmlNode.NodeType = XmlNodeType.Comment Then
            Return 0
        End If
        If ObjAttrXmlNode.Name <> "Object" Then
            Return 0
        End If

        ' Name, ID and Type attributes are required, as for steps. The element's InnerText, which
        ' includes the text of any child markup, becomes the value. Objects are not looked up in
        ' m_GrmDic.
        shObjectAttr.m_Name = ObjAttrXmlNode.Attributes("Name").Value
        shObjectAttr.m_ID = ObjAttrXmlNode.Attributes("ID").Value
        m_MagID.AddID(shObjectAttr.m_ID)

        shObjectAttr.m_bSelected = False
        shObjectAttr.ObjectOrAttr = "Object"
        shObjectAttr.m_DataType = Grammar.StringToGrmIType(ObjAttrXmlNode.Attributes("Type").Value)
        shObjectAttr.ObjectValue = ObjAttrXmlNode.InnerText
        Return 0
    End Function
    ''' <summary>
    ''' 分析Lot文件中的一部分表示Attr的内容，将其转化位ShowFunctionItem格式的数据
    ''' </summary>
    ''' <param name="ObjAttrXmlNode">要分析的节点</param>
    ''' <param name="shObjectAttr">被写入的ShowObjectAttr（所写入的被填充，不是新生成的ShowObjectAttr）</param>
    ''' <remarks></remarks>
    Private Function PharseLotXml_Attr(ByVal ObjAttrXmlNode As XmlNode, ByRef shObjectAttr As ShowObjectAttr)

        If ObjAttrXmlNode.NodeType = XmlNodeType.Comment Then
            Return 0
        End If

        If ObjAttrXmlNode.Name <> "Attr" Then
            Return 0
        End If

        ' Builds an Attr the way a step is built: its grammar template, looked up by Name, lays
        ' out Info and Var items, and then Var children supply IDs and content. Unlike steps, Attr
        ' vars have no Function case and set vars get no choice list here. Every var that is not a
        ' set holds further Object or Attr entries, parsed recursively through
        ' PharseLotXml_ObjAttr_All.
        shObjectAttr.m_Name = ObjAttrXmlNode.Attributes("Name").Value
        shObjectAttr.m_ID = ObjAttrXmlNode.Attributes("ID").Value
        m_MagID.AddID(shObjectAttr.m_ID)

        shObjectAttr.m_bSelected = False
        shObjectAttr.ObjectOrAttr = "Attr"
        shObjectAttr.m_DataType = Grammar.StringToGrmIType(ObjAttrXmlNode.Attributes("Type").Value)


        Dim grmItem As GrmItem
        grmItem = m_GrmDic(shObjectAttr.m_Name)

        shObjectAttr.itemList = New List(Of ShowObjectAttrItem)
        Dim sp() As String
        sp = Regex.Split(grmItem.m_Strs.Trim, "[\[\]]")

        For Each typeName As String In sp
            If (typeName.Trim.Length = 0) Then
                Continue For
            End If
            Dim sItem As New ShowObjectAttrItem
            sItem.parent = shObjectAttr


            Dim grmVar As GrmVar
            grmVar = Grammar.GetGrmVar(grmItem, typeName)
            If (Not grmVar Is Nothing) Then

                sItem.m_Name = grmVar.m_Name
                sItem.m_ItemClass = shItemClass.Var
                sItem.m_VarType = Grammar.StringToGrmIType(grmVar.m_AcceptType)
            Else
                sItem.m_Name = ""
                sItem.m_ItemClass = shItemClass.Info
                sItem.m_VarType = GrmIType.tNone
                sItem.InfoText = typeName

            End If

            shObjectAttr.itemList.Add(sItem)
        Next


        Dim FunNodeName As String
        For Each xmlChildNode As XmlNode In ObjAttrXmlNode.ChildNodes
            If xmlChildNode.Name = "Var" Then
                FunNodeName = xmlChildNode.Attributes("Name").Value

                Dim shFunItem As ShowObjectAttrItem = SearchItemList(shObjectAttr.itemList, FunNodeName)
                If shFunItem Is Nothing Then
                    Continue For
                End If

                shFunItem.m_VarID = xmlChildNode.Attributes("ID").Value
                m_MagID.AddID(shFunItem.m_VarID)
                If shFunItem.m_VarType = GrmIType.tSet Then
                    shFunItem.SetText = xmlChildNode.InnerText
                End If


                If Not (shFunItem.m_VarType = GrmIType.tSet) Then
                    PharseLotXml_ObjAttr_All(xmlChildNode, shFunItem)
                End If

            End If
        Next


    End Function

    ''' <summary>
    ''' Linear search returning the first item whose m_Name equals lookName, or Nothing. Info items
    ''' are given an empty m_Name, so an empty lookName would match the first Info item.
    ''' </summary>
    Private Function SearchItemList(ByRef itemList As List(Of ShowFunctionItem), ByVal lookName As String) As ShowFunctionItem
        For Each sf As ShowFunctionItem In itemList
            If sf.m_Name = lookName Then
                Return sf
            End If
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' The same search over an Attr's items.
    ''' </summary>
    Private Function SearchItemList(ByRef itemList As List(Of ShowObjectAttrItem), ByVal lookName As String) As ShowObjectAttrItem
        For Each sf As ShowObjectAttrItem In itemList
            If sf.m_Name = lookName Then
                Return sf
            End If
        Next

        Return Nothing
    End Function


    ''' <summary>
    ''' 控件的名字文法
    ''' </summary>
    ''' <param name="txtBox"></param>
    ''' <param name="parentItem">名字所在的父实体。只支持ShowFunctionItem或者ShowObjectAttrItem类型的参数</param>
    ''' <remarks></remarks>
    Public Function InitHText_Grm(ByRef txtBox As HText, ByVal parentItem As Object)

        ' parentItem is an item, so its parent is the owning step or Attr. That owner's name
        ' selects the grammar entry, and the item's own name selects the var. Late binding through
        ' Object lets both item classes pass. On a match, the var definition is stored on the box,
        ' including its own copy of the accepted choices. m_GrmItem is set even when no var
        ' matches. False comes back when the owner's name or its vars are absent.
        Dim varAcc As String = CType(CType(parentItem, Object).parent, Object).m_Name
        Dim varStr As String = CType(parentItem, Object).m_Name
        If Not (m_GrmDic.ContainsKey(varAcc)) Then
            Return False
        End If
        Dim item As GrmItem = m_GrmDic(varAcc)
        txtBox.m_GrmItem = item

        Dim varItem As GrmVar = Nothing

        If item.m_Vars Is Nothing Then
            Return False
        End If

        For Each varItem In item.m_Vars
            If varItem.m_Name = varStr Then
                txtBox.m_VarGrm = New GrmVar
                txtBox.m_VarGrm.m_Name = varItem.m_Name
                txtBox.m_VarGrm.m_AcceptType = varItem.m_AcceptType
                If Not varItem.m_Accepts Is Nothing Then
                    txtBox.m_VarGrm.m_Accepts = New List(Of String)
                    For Each oSet As String In varItem.m_Accepts
                        txtBox.m_VarGrm.m_Accepts.Add(oSet)
                    Next
                End If
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' 构造整个流程图中的所有控件
    ''' </summary>
    ''' <remarks></remarks>
    Public Function CreateAllCtls(ByVal tabs As Integer)

        ' Builds controls for the top-level steps. Placing them on the form is left to
        ' ShowAllCtls.
        CreateByFuncionList(m_LotXmlFunList)
    End Function

    Public Function CreateByFuncionList(ByVal funList As List(Of ShowFunction))

        ' A Nothing list builds nothing.
        If funList Is Nothing Then
            Return 0
        End If

        For Each func As ShowFunction In funList
            CreateByFunction(func)
        Next
    End Function

    ''' <summary>
    ''' 构造新的对象控件（一个函数项目中的参数），在现有控件的基础上增加所要求的控件
    ''' </summary>
    ''' <param name="shObj"></param>
    ''' <remarks></remarks>
    Public Function CreateByVar(ByVal shObj As ShowObjectAttr)
        ' An entry without a parent has no frame to join. Otherwise, a new panel is added to the
        ' frame of the step or Attr that owns the entry's item, reached through parent.parent. The
        ' Object or Attr builder then fills that panel. An entry marked neither Object nor Attr
        ' leaves the panel empty.
        If shObj.parent Is Nothing Then
            Return 0
        End If
        Dim flow0 As New HFlowLayoutPanel()

        shObj.parent.parent.ctlfrm.controls.add(flow0)

        If shObj.ObjectOrAttr = "Object" Then
            CreateByObject(flow0, shObj)
        End If
        If shObj.ObjectOrAttr = "Attr" Then
            CreateByAttr(flow0, shObj)
        End If


    End Function
    ''' <summary>
    ''' 构造属性控件
    ''' </summary>
    ''' <param name="parentCtl"></param>
    ''' <param name="shObj"></param>
    ''' <remarks></remarks>
    Public Function CreateByAttr(ByVal parentCtl As Object, ByVal shObj As ShowObjectAttr)


        If shObj.parent Is Nothing Then
            Return 0
        End If
        ' The given panel becomes the Attr's frame and is emptied first. A panel that held
        ' something else, such as the wrapper of an add box, is therefore taken over whole.
        shObj.ctlFrm = parentCtl


        shObj.ctlFrm.controls.clear


        ' Each Info piece becomes a text box tagged with the Attr's ID, bound to the grammar of
        ' the owning item, with a tooltip naming the Attr's data type. Each Var piece builds its
        ' own entry list through CreateByVarList.
        For Each oItem As ShowObjectAttrItem In shObj.itemList

            If oItem.m_ItemClass = shItemClass.Info Then
                Dim txt As New HText()
                InitHText(txt, shObj.m_ID, True, "Attr", HText_Action.None, oItem.InfoText)
                InitHText_Grm(txt, shObj.parent)
                oItem.ctl = txt
                shObj.ctlFrm.controls.add(txt)
                m_Form.ToolTip1.SetToolTip(txt, Grammar.GrmITypeToUserTip(shObj.m_DataType) & "类型")
                txt.AutoWidth()

                txt.BackColor = Color.LightBlue
            Else
                If oItem.m_ItemClass = shItemClass.Var Then
                    CreateByVarList(oItem.varList, oItem)
                End If
            End If
        Next
        ' A hidden mini button, tagged with the Attr's ID and showing x, is appended last in the
        ' frame.
        Dim b As New HMiniButton
        InitHMiniBtn(b, shObj.m_ID, "Attr", "x", True)
        shObj.ctlFrm.Controls.Add(b)
        b.Visible = False
    End Function

    ''' <summary>
    ''' Builds the yellow add box for an item that holds Object or Attr entries. The box is placed
    ''' inside its own wrapper panel in the frame of the item's owner. CtlIndex -1 leaves the
    ''' wrapper at the end; any other value moves it to that index. The box becomes parentItem.ctl,
    ''' so FunList_RefreshAddAttr updates this newest box. varList must be Nothing or non-empty,
    ''' because Last throws on an empty list.
    ''' </summary>
    Public Function Create_AttrAdd(ByVal varList As List(Of ShowObjectAttr), ByVal parentItem As Object, Optional ByVal CtlIndex As Integer = -1, Optional ByVal bVisble As Boolean = False)

        Dim txtt As New HText()
        ' The box is tagged with the item's VarID, so edits made through it find the item again
        ' with GetItem_ByID.
        InitHText(txtt, parentItem.m_VarID, False, "Attr", HText_Action.Add, "")
        InitHText_Grm(txtt, parentItem)

        txtt.Width = 25
        txtt.SetAddDiv()
        txtt.BackColor = Color.Yellow
        txtt.BorderStyle = BorderStyle.FixedSingle
        txtt.Margin = New Padding(0, 0, 1, 0)


        Dim screenFlow = New HFlowLayoutPanel
        screenFlow.Controls.Add(txtt)

        parentItem.ctl = txtt

        parentItem.parent.ctlFrm.controls.add(screenFlow)
        If CtlIndex <> -1 Then
            parentItem.parent.ctlFrm.controls.SetChildIndex(screenFlow, CtlIndex)
        End If

        Dim s As String = ""
        If varList Is Nothing Then
            s = ""
        Else
            s = Grammar.GrmITypeToString(varList.Last.m_DataType)
        End If
        txtt.m_AttrMainBodyType = s

        txtt.Visible = bVisble
    End Function

    ''' <summary>
    ''' 显示所有控件
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ShowAllCtls()
        ' Adds each top-level step frame to the main panel. Each frame just added gets a flow
        ' break, so every step starts a new row, and a bottom margin of 10. The add-function box
        ' is placed after all steps. The frames must already exist, as after CreateAllCtls.
        For Each oFun As ShowFunction In m_LotXmlFunList
            If oFun.parent Is Nothing Then
                m_Form.main.Controls.Add(oFun.ctlFrm)

                If m_Form.main.Controls.Count > 0 Then
                    m_Form.main.SetFlowBreak(m_Form.main.Controls(m_Form.main.Controls.Count - 1), True)
                    m_Form.main.Controls(m_Form.main.Controls.Count - 1).Margin = New Padding(0, 0, 2, 10)
                End If
            End If
        Next
        ShowAddFunction()

    End Function
    ''' <summary>
    ''' 显示加函数的按钮
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ShowAddFunction()
        Dim oText As New HText()


        ' The empty ID tells FunList_AddFunction to add a top-level step. This box sits last in
        ' the main panel, and new steps are inserted at its index, so they stay above it.
        InitHText(oText, "", False, "Function", HText_Action.Add, "")
        oText.Width = 60

        oText.SetAddDiv()
        oText.BackColor = Color.Yellow
        oText.BorderStyle = BorderStyle.FixedSingle
        oText.Margin = New Padding(0, 0, 2, 10)
        m_Form.main.Controls.Add(oText)

    End Function

    ''' <summary>
    ''' 通过ID获取Lot中的Item（指针）
    ''' </summary>
    ''' <param name="id"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetItem_ByID(ByVal id As String)
        ' Searches the whole tree depth-first and returns the first matching ShowFunction,
        ' ShowFunctionItem, ShowObjectAttr or ShowObjectAttrItem, or Nothing. A blank id is
        ' rejected first for two reasons: VB compares a Nothing string as equal to "", and parsing
        ' never gives Info items a VarID. A blank id could otherwise match an Info item.
        Dim ret = Nothing
        If id.Trim.Length = 0 Then
            Return ret
        End If
        Return GetItem_FunList(m_LotXmlFunList, id)
    End Function
    Private Function GetItem_FunList(ByRef funList As List(Of ShowFunction), ByVal id As String)
        Dim ret = Nothing

        If id.Trim.Length = 0 Then
            Return ret
        End If

        ' For each step, the order is its own ID, then for each item its VarID, its nested steps
        ' and its Object or Attr entries. With duplicate IDs, the first in this order wins.
        For Each oFun As ShowFunction In funList
            If oFun.m_ID = id Then
                Return oFun
            End If

            If oFun.itemList Is Nothing Then
                Continue For
            End If


            For Each oFunItem As ShowFunctionItem In oFun.itemList
                If oFunItem.m_VarID = id Then
                    Return oFunItem
                End If

                If oFunItem.funList Is Nothing = False Then
                    ret = GetItem_FunList(oFunItem.funList, id)
                    If ret Is Nothing = False Then
                        Return ret
                    End If
                End If

                If (oFunItem.varList Is Nothing = False) Then
                    ret = GetItem_VarList(oFunItem.varList, id)
                    If (ret Is Nothing = False) Then
                        Return ret
                    End If
                End If
            Next

        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Entries are matched by their own ID, then Attr items by VarID and by their nested entries.
    ''' An entry without an item list is matched only by its own ID.
    ''' </summary>
    Private Function GetItem_VarList(ByRef varList As List(Of ShowObjectAttr), ByVal id As String)
        Dim ret = Nothing
        If id.Trim.Length = 0 Then
            Return ret
        End If

        For Each oVar As ShowObjectAttr In varList
            If oVar.m_ID = id Then
                Return oVar
            End If

            If oVar.itemList Is Nothing Then
                Continue For
            End If
            For Each oAttr As ShowObjectAttrItem In oVar.itemList
                If oAttr.m_VarID = id Then
                    Return oAttr
                End If

                If Not (oAttr.varList Is Nothing) Then
                    ret = GetItem_VarList(oAttr.varList, id)
                    If Not (ret Is Nothing) Then
                        Return ret
                    End If
                End If
            Next

        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' 用id查找其parent不是FunctionItem的Var项，设置其值 
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="v"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetValue_ByID(ByVal id As String, ByVal v As String) As Boolean

        If id.Trim.Length = 0 Then
            Return False
        End If

        Dim item = GetItem_ByID(id)
        If item Is Nothing Then
            Return False
        End If

        Dim shOBJ As ShowObjectAttr
        Dim shItem As ShowFunctionItem
        Dim shItem2 As ShowObjectAttrItem

        ' Only two kinds of value can be written: the chosen text of a set-typed Var item, on a
        ' step or an Attr, and an Object's value. Steps, Attrs, Info items and Var items of other
        ' types return False. Types are compared by exact full name, so a subclass would not
        ' match.
        Dim typeName As String = item.GetType().FullName
        If typeName = GetType(ShowFunction).FullName Then
            Return False
        ElseIf typeName = GetType(ShowFunctionItem).FullName Then
            shItem = CType(item, ShowFunctionItem)

            If shItem.m_ItemClass = shItemClass.Var Then
                If shItem.m_VarType = GrmIType.tSet Then
                    shItem.SetText = v
                    Return True
                End If
            End If

        ElseIf typeName = GetType(ShowObjectAttr).FullName Then
            shOBJ = CType(item, ShowObjectAttr)
            If shOBJ.ObjectOrAttr = "Object" Then
                shOBJ.ObjectValue = v
                Return True
            End If

        ElseIf typeName = GetType(ShowObjectAttrItem).FullName Then
            shItem2 = CType(item, ShowObjectAttrItem)
            If shItem2.m_ItemClass = shItemClass.Var Then
                If shItem2.m_VarType = GrmIType.tSet Then
                    shItem2.SetText = v
                    Return True
                End If
            End If
        End If
        Return False

    End Function


    Private Function FunList_RefreshAddAttr(ByVal VarID As String)

        Dim objOrAttr = GetItem_ByID(VarID)
        If objOrAttr Is Nothing Then
            Return False
        End If

        Dim s As String
        s = ""
        ' The add box's expected type follows the type of the last entry in the list. It is empty
        ' when the list is Nothing or empty.
        If objOrAttr.varList Is Nothing OrElse objOrAttr.varList.Count = 0 Then
            s = ""
        Else
            Dim shLastAttr As ShowObjectAttr = objOrAttr.varList.Item(objOrAttr.varList.Count - 1)
            s = Grammar.GrmITypeToString(shLastAttr.m_DataType)

        End If

        ' ctl must be the HText stored by Create_AttrAdd. With no control or any other control
        ' type, the box is left unchanged.
        If objOrAttr.ctl Is Nothing = True Then
            Return False
        End If
        If objOrAttr.ctl.GetType().FullName <> GetType(HText).FullName Then
            Return False
        End If

        Dim hTxt As HText = objOrAttr.ctl

        hTxt.m_AttrMainBodyType = s

    End Function

    ''' <summary>
    ''' Adds a new Object to the item with VarID, where ht is that item's add box. The Object
    ''' element comes from Xml_MemObject with a fresh ID and is parsed like a loaded one, then
    ''' appended last in varList. Its controls are built into the add box's wrapper panel, and a new
    ''' visible add box goes right after it. The entry therefore appears where the box was, and a
    ''' box follows it.
    ''' </summary>
    Public Function FunList_AddObject(ByVal ht As HText, ByVal VarID As String, ByVal grmItem As GrmItem, ByVal v As String) As Boolean

        Dim ret As Boolean = False
        Dim idx As Integer

        Dim objOrAttr = GetItem_ByID(VarID)
        If objOrAttr Is Nothing Then
            Return (False)
        End If

        If objOrAttr.varList Is Nothing Then
            objOrAttr.varList = New List(Of ShowObjectAttr)
        End If

        Dim orgNode = Xml_MemObject(grmItem, v)
        Dim nshOBJ As New ShowObjectAttr
        PharseLotXml_Obj(orgNode, nshOBJ)
        nshOBJ.parent = objOrAttr

        orgNode = Nothing
        objOrAttr.varList.Add(nshOBJ)

        ' ht.Parent is the wrapper made by Create_AttrAdd, and ht.Parent.Parent is the owner's
        ' frame. If the wrapper sits at index 3, idx is 4, so the new add box lands just after the
        ' wrapper that now shows the Object.
        idx = ht.Parent.Parent.Controls.GetChildIndex(ht.Parent) + 1      'start,end 加入的时候需要插到第几个位置

        CreateByObject(ht.Parent, nshOBJ)
        Create_AttrAdd(objOrAttr.varList, objOrAttr, idx, True)

        Return (True)

    End Function

    ''' <summary>
    ''' 换一个对象值
    ''' </summary>
    ''' <param name="ht"></param>
    ''' <param name="ObjID"></param>
    ''' <param name="grmItem">语法对象</param>
    ''' <param name="v">新的值</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FunList_ReplaceObject(ByVal ht As HText, ByVal ObjID As String, ByVal grmItem As GrmItem, ByVal v As String) As Boolean
        Dim ret As Boolean = False

        ' Replaces an Object with one built from grmItem and v while keeping ObjID, so IDs held by
        ' controls and lookups stay valid. The new entry takes the old one's place in the parent's
        ' varList and is drawn into ht.Parent. The parent's add box is then re-typed, because the
        ' replaced entry may be the last one.
        Dim objOrAttr = GetItem_ByID(ObjID)
        If objOrAttr Is Nothing Then
            Return False
        End If

        Dim parentItem = objOrAttr.parent
        Dim parentVarID As String = parentItem.m_VarID

        Dim orgNode = Xml_MemObject(grmItem, v, ObjID)
        Dim nshOBJ As New ShowObjectAttr
        PharseLotXml_Obj(orgNode, nshOBJ)
        nshOBJ.parent = parentItem
        orgNode = Nothing
        ' The replaced object's own entry in the parent's list is overwritten.
        objOrAttr.parent.varList.Item(objOrAttr.parent.varList.IndexOf(objOrAttr)) = nshOBJ

        CreateByObject(ht.Parent, nshOBJ)
        FunList_RefreshAddAttr(parentVarID)

        Return True
    End Function

    ''' <summary>
    ''' 增加一个属性
    ''' </summary>
    ''' <param name="ht"></param>
    ''' <param name="VarID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FunList_AddAttr(ByVal ht As HText, ByVal VarID As String, ByVal grmItem As GrmItem) As Boolean
        Dim ret As Boolean = False

        Dim idx As Integer
        Dim objOrAttr = GetItem_ByID(VarID)
        If objOrAttr Is Nothing Then
            Return False
        End If

        If objOrAttr.varList Is Nothing Then
            objOrAttr.varList = New List(Of ShowObjectAttr)
        End If

        ' Works like FunList_AddObject, but the new Attr comes from Xml_MemAttr, whose Vars carry
        ' default Objects for Number, String and Range parameters. CreateByAttr empties the add
        ' box's wrapper before filling it with the Attr.
        Dim orgNode = Xml_MemAttr(grmItem)
        Dim nshOBJ As New ShowObjectAttr
        PharseLotXml_Attr(orgNode, nshOBJ)
        nshOBJ.parent = objOrAttr

        orgNode = Nothing
        objOrAttr.varList.Add(nshOBJ)


        idx = ht.Parent.Parent.Controls.GetChildIndex(ht.Parent) + 1      'start,end 加入的时候需要插到第几个位置

        CreateByAttr(ht.Parent, nshOBJ)
        Create_AttrAdd(objOrAttr.varList, objOrAttr, idx, True)
        Return (True)

    End Function

    ''' <summary>
    ''' 删除一个Attr
    ''' </summary>
    ''' <param name="AttrID">要删除的Attr ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FunList_DeleteAttr(ByVal AttrID As String) As Boolean
        Dim ret As Boolean = False

        Dim objOrAttr = GetItem_ByID(AttrID)
        If objOrAttr Is Nothing Then
            Return False
        End If

        ' Any ShowObjectAttr passes this type check, Objects included.
        If objOrAttr.GetType().FullName <> GetType(ShowObjectAttr).FullName Then
            Return False
        End If

        Dim attr = CType(objOrAttr, ShowObjectAttr)

        Dim parentAttrID As String = attr.parent.m_VarID

        ' The frame is taken off the form before the entry leaves its parent's list. The parent's
        ' add box is then re-typed for the new last entry.
        attr.ctlFrm.parent.controls.remove(attr.ctlFrm)
        attr.parent.varlist.remove(attr)


        FunList_RefreshAddAttr(parentAttrID)

        Return True

    End Function

    ''' <summary>
    ''' Builds a step from grmItem through Xml_MemFunction, which may give it a new loop ID, and
    ''' parses it at depth 0. With an empty VarID the step joins the top-level list. Otherwise it
    ''' joins the funList of the Function-typed item with that ID and takes a depth one more than
    ''' that item's step, reached through parentItem.parent.
    ''' </summary>
    Public Function FunList_AddFunction(ByVal ht As HText, ByVal VarID As String, ByVal grmItem As GrmItem) As Boolean
        Dim ret As Boolean = False

        Dim idx As Integer

        Dim nodeXml = Xml_MemFunction(grmItem)


        Dim nshFunc As New ShowFunction
        PharseLotXml_Function(nodeXml, nshFunc, 0)


        If VarID = "" Then
            nshFunc.parent = Nothing
            nshFunc.m_nDeep = 0
            m_LotXmlFunList.Add(nshFunc)
        Else
            Dim parentItem = GetItem_ByID(VarID)
            If parentItem Is Nothing Then
                Return False
            End If

            If parentItem.funList Is Nothing Then
                parentItem.funList = New List(Of ShowFunction)
            End If
            nshFunc.parent = parentItem
            nshFunc.m_nDeep = parentItem.parent.m_nDeep + 1
            parentItem.funList.Add(nshFunc)

        End If

        nodeXml = Nothing

        CreateByFunction(nshFunc)

        If VarID = "" Then
            ' Only top-level frames are added here. Each gets a flow break so it starts its own
            ' row, as in ShowAllCtls.
            m_Form.main.Controls.Add(nshFunc.ctlFrm)
            m_Form.main.SetFlowBreak(nshFunc.ctlFrm, True)
        End If

        ' SetChildIndex needs the frame to be a child of ht.Parent already. For a top-level step,
        ' the lines above put it in the main panel, where the add-function box sits. Moving the
        ' frame to the box's index places it just before the box.
        idx = ht.Parent.Controls.GetChildIndex(ht)
        ht.Parent.Controls.SetChildIndex(nshFunc.ctlFrm, idx)
        Return (True)

    End Function
    Public Function FunList_DeleteFunction(ByVal FunID As String) As Boolean
        Dim ret As Boolean = False

        Dim objOrAttr = GetItem_ByID(FunID)
        If objOrAttr Is Nothing Then
            Return (False)
        End If
        If objOrAttr.GetType().FullName <> GetType(ShowFunction).FullName Then
            Return (False)
        End If

        ' Removing the step's frame also removes every control inside it. The step then leaves
        ' whichever list holds it: the parent item's funList for a nested step, or the top-level
        ' list otherwise. Its nested steps and entries go with it.
        Dim shFun As ShowFunction = CType(objOrAttr, ShowFunction)

        shFun.ctlFrm.Parent.controls.remove(shFun.ctlFrm)
        If shFun.parent Is Nothing = False Then
            shFun.parent.funList.Remove(shFun)
        Else
            m_LotXmlFunList.Remove(shFun)
        End If


        ret = True
        Return ret

    End Function
    ''' <summary>
    ''' 改变对象的值(一般是输入一个新的文本常值)
    ''' </summary>
    ''' <param name="ObjID"></param>
    ''' <param name="v"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FunList_ChangeObjectValue(ByVal ObjID As String, ByVal v As String) As Boolean
        Dim ret As Boolean = False

        Dim objOrAttr = GetItem_ByID(ObjID)
        If objOrAttr Is Nothing Then
            Return False
        End If
        ' Only the class is checked, not ObjectOrAttr. SaveToXml writes ObjectValue for Objects
        ' alone.
        If objOrAttr.GetType().FullName <> GetType(ShowObjectAttr).FullName Then
            Return False
        End If

        Dim shOBJ As ShowObjectAttr = CType(objOrAttr, ShowObjectAttr)
        shOBJ.ObjectValue = v
        Return True

    End Function
    ''' <summary>
    ''' 修改combo值
    ''' </summary>
    ''' <param name="id">ctl的id</param>
    ''' <param name="v">下一个值的名字</param>
    ''' <returns>所定位的参数(ShowFunctionItem)是否是combo</returns>
    ''' <remarks></remarks>
    Public Function FunList_ChangeComboValue(ByVal id As String, ByVal v As String) As Boolean
        Dim ret As Boolean = False

        Dim objOrAttr = GetItem_ByID(id)
        If objOrAttr Is Nothing Then
            Return False
        End If
        ' Either item class is accepted, and SetText is set through late binding. m_VarType is not
        ' checked.
        If objOrAttr.GetType().FullName <> GetType(ShowFunctionItem).FullName _
            And objOrAttr.GetType().FullName <> GetType(ShowObjectAttrItem).FullName Then
            Return False
        End If

        objOrAttr.SetText = v
        Return True

    End Function

    ''' <summary>
    ''' 查询travelID集合，从某个ID往外查询，查到第二个travelID为止
    ''' </summary>
    ''' <param name="RltLst">求取的结果列表</param>
    ''' <param name="id"></param>
    ''' <returns>是否存在该ID</returns>
    ''' <remarks></remarks>
    Public Function SearchTravelID(ByRef RltLst As List(Of String), ByVal id As String) As Boolean
        If id.Trim.Length = 0 Then
            Return False
        End If

        Dim obj As Object
        obj = GetItem_ByID(id)
        If obj Is Nothing Then
            Return False
        End If

        ' The result list is filled through ReverseSearchTravelID, starting from the item found
        ' for id.
        Return ReverseSearchTravelID(RltLst, obj, 0)

    End Function

    ''' <summary>
    ''' Climbs parent links from item to the root. funCount counts the steps met on the way. The
    ''' first step, whether the start item itself or the step holding it, is skipped, so only
    ''' enclosing loop steps are listed, nearest first. Example: for an Object in step C (loop 3),
    ''' inside step B (no loop), inside step A (loop 1), C is count 1 and skipped, B adds nothing,
    ''' and A at count 3 adds "1". Items of other classes only pass the walk upward.
    ''' </summary>
    Private Function ReverseSearchTravelID(ByRef lst As List(Of String), ByVal item As Object, ByRef funCount As Integer) As Boolean
        If item Is Nothing Then Return False

        Dim tp As String = item.GetType().FullName
        If tp = GetType(ShowFunction).FullName Then
            funCount = funCount + 1
            Dim shFun As ShowFunction
            shFun = CType(item, ShowFunction)
            If shFun.m_TravelID <> "" Then
                If funCount > 1 Then
                    lst.Add(shFun.m_TravelID)
                End If
            End If
        ElseIf tp = GetType(ShowFunctionItem).FullName Then

        ElseIf tp = GetType(ShowObjectAttr).FullName Then

        ElseIf tp = GetType(ShowObjectAttrItem).FullName Then

        End If

        If item.parent Is Nothing = False Then
            ReverseSearchTravelID(lst, item.parent, funCount)
        End If
        Return True

    End Function
    ''' <summary>
    ''' Top-down counterpart that walks the tree in document order. It appends the loop ID of every
    ''' step it visits before testing that step's ID, and stops at the first match. IDs appended on
    ''' branches that did not contain the target stay in lst, so loop steps visited earlier also
    ''' appear. Steps and Object or Attr entries are matched, but item VarIDs are not.
    ''' </summary>
    Private Function SearchTravelID_FunList(ByRef funList As List(Of ShowFunction), ByRef lst As List(Of String), ByVal id As String) As Boolean

        If id.Trim.Length = 0 Then
            Return False
        End If

        Dim ret As Boolean = False
        For Each oFunc As ShowFunction In funList

            If oFunc.m_TravelID <> "" Then
                lst.Add(oFunc.m_TravelID)
            End If


            If oFunc.m_ID = id Then
                ret = True
                Return True
            End If

            For Each oItem As ShowFunctionItem In oFunc.itemList
                If oItem.funList Is Nothing = False Then
                    ret = SearchTravelID_FunList(oItem.funList, lst, id)
                    If ret = True Then
                        Return True
                    End If
                End If
                If oItem.varList Is Nothing = False Then
                    ret = SearchTravelID_VarList(oItem.varList, lst, id)
                    If ret = True Then
                        Return True
                    End If
                End If

            Next

        Next
        Return False
    End Function

    Private Function SearchTravelID_VarList(ByRef varList As List(Of ShowObjectAttr), ByRef lst As List(Of String), ByVal id As String) As Boolean

        If id.Trim.Length = 0 Then
            Return False
        End If

        Dim ret As Boolean = False

        ' Entries are matched only by their own ID. Attr items are searched for nested entries,
        ' but their VarIDs are not compared.
        For Each svOBJ As ShowObjectAttr In varList
            If svOBJ.m_ID = id Then

                ' The owning step's own loop ID is removed here, after the outer walk added it.
                ' This keeps the nearest step out of the result, which matches
                ' ReverseSearchTravelID. It is applied only when the object hangs directly off a
                ' step parameter, not when it is nested inside an Attr.
                If CType(svOBJ.parent, Object).GetType.FullName = GetType(ShowFunctionItem).FullName Then
                    If CType(svOBJ.parent, Object).parent.m_TravelID <> "" Then
                        lst.Remove(CType(svOBJ.parent, Object).parent.m_TravelID)
                    End If
                End If

                ret = True
                Return True
            End If

            If svOBJ.itemList Is Nothing Then
                Continue For
            End If

            For Each oItem As ShowObjectAttrItem In svOBJ.itemList

                If oItem.varList Is Nothing = False Then
                    ret = SearchTravelID_VarList(oItem.varList, lst, id)
                    If ret = True Then
                        Return True
                    End If
                End If

            Next

        Next
        Return False

    End Function


    ''' <summary>
    ''' 增加遍历所需要的grm语法项目
    ''' </summary>
    ''' <param name="grmDic"></param>
    ''' <param name="orderNum">增加的语法项目的遍历ID</param>
    ''' <remarks></remarks>
    Public Function AddGrmItem_ForEach(ByRef grmDic As Dictionary(Of String, GrmItem), ByVal orderNum As String)
        ' Adds two dynamic Object entries for loop orderNum, one typed Range and one typed Number.
        ' The name, title and template of each come from DealForEachVars. The template equals the
        ' name and has no brackets. ContainsKey guards Add, which throws on a duplicate key, so
        ' parsing the same loop ID twice is harmless.
        Dim item = New GrmItem
        item.m_Name = DealForEachVars.GenRangeName(orderNum)
        item.m_Title = DealForEachVars.GenRangeName(orderNum)
        item.m_Strs = DealForEachVars.GenRangeName(orderNum)
        item.m_Type = "Range"
        item.m_BigType = "Object"
        item.m_BigTypeCn = "遍历对象"
        item.m_ToolTip = "遍历操作中(一个循环操作)，当前正在操作的单元格。"
        item.bShow = True
        item.bDynamic = True
        If Not grmDic.ContainsKey(item.m_Name) Then
            grmDic.Add(item.m_Name, item)
        End If

        item = New GrmItem
        item.m_Name = DealForEachVars.GenCountName(orderNum)
        item.m_Title = DealForEachVars.GenCountName(orderNum)
        item.m_Strs = DealForEachVars.GenCountName(orderNum)
        item.m_Type = "Number"
        item.m_BigType = "Object"
        item.m_BigTypeCn = "遍历对象"
        item.m_ToolTip = "遍历操作中(一个循环操作)，当前进行的次数。"
        item.bShow = True
        item.bDynamic = True
        If Not grmDic.ContainsKey(item.m_Name) Then
            grmDic.Add(item.m_Name, item)
        End If

    End Function

    Public Function Xml_MemObject(ByVal grmItem As GrmItem, ByVal v As String, Optional ByVal orgID As String = "") As XmlNode
        Dim oTempXmlDoc As New XmlDocument()
        ' The template document is loaded only to own the new element, which is never inserted
        ' into it, so the file on disk is not changed. The file must exist, or Load throws.
        Dim filePath As String = AppDomain.CurrentDomain.BaseDirectory() + "\\TempMemory.xml"
        Dim oElem As XmlElement

        oTempXmlDoc.Load(filePath)

        Dim newID As String = ""

        ' A given orgID is kept, as FunList_ReplaceObject needs. Otherwise a new ID comes from
        ' m_MagID.GenID.
        If orgID = "" Then
            newID = m_MagID.GenID
        Else
            newID = orgID
        End If

        oElem = oTempXmlDoc.CreateElement("Object")
        oElem.SetAttribute("Name", grmItem.m_Name)
        oElem.SetAttribute("Type", grmItem.m_Type)
        oElem.SetAttribute("ID", newID)
        oElem.InnerText = v

        Return oElem


    End Function

    ''' <summary>
    ''' Builds a detached Attr element with one Var per grammar var, each with a new ID. Number,
    ''' String and Range vars get a default Object built from the grammar entries 数字, 文本 and 单元格,
    ''' with the values "1", "" and "". Those keys must exist in m_GrmDic. Vars of other accept
    ''' types get no content.
    ''' </summary>
    Public Function Xml_MemAttr(ByVal grmItem As GrmItem) As XmlNode
        Dim oTempXmlDoc As New XmlDocument()
        Dim filePath As String = AppDomain.CurrentDomain.BaseDirectory() + "\\TempMemory.xml"
        Dim oElem As XmlElement

        oTempXmlDoc.Load(filePath)

        oElem = oTempXmlDoc.CreateElement("Attr")
        oElem.SetAttribute("Name", grmItem.m_Name)
        oElem.SetAttribute("Type", grmItem.m_Type)
        oElem.SetAttribute("ID", m_MagID.GenID)

        If Not grmItem.m_Vars Is Nothing Then
            For Each oVar As GrmVar In grmItem.m_Vars
                Dim oElem2 = oTempXmlDoc.CreateElement("Var")
                oElem2.SetAttribute("Name", oVar.m_Name)
                oElem2.SetAttribute("AcceptType", oVar.m_AcceptType)
                oElem2.SetAttribute("ID", m_MagID.GenID)
                If oVar.m_AcceptType = "Number" Then
                    Dim oElemObj = oTempXmlDoc.CreateElement("Object")
                    Dim grm As GrmItem = m_GrmDic("数字")
                    oElemObj.SetAttribute("Name", grm.m_Name)
                    oElemObj.SetAttribute("Type", grm.m_Type)
                    oElemObj.SetAttribute("ID", m_MagID.GenID)
                    oElemObj.InnerText = "1"
                    oElem2.AppendChild(oElemObj)
                End If
                If oVar.m_AcceptType = "String" Then
                    Dim oElemObj = oTempXmlDoc.CreateElement("Object")
                    Dim grm As GrmItem = m_GrmDic("文本")
                    oElemObj.SetAttribute("Name", grm.m_Name)
                    oElemObj.SetAttribute("Type", grm.m_Type)
                    oElemObj.SetAttribute("ID", m_MagID.GenID)
                    oElemObj.InnerText = ""
                    oElem2.AppendChild(oElemObj)
                End If
                If oVar.m_AcceptType = "Range" Then
                    Dim oElemObj = oTempXmlDoc.CreateElement("Object")
                    Dim grm As GrmItem = m_GrmDic("单元格")
                    oElemObj.SetAttribute("Name", grm.m_Name)
                    oElemObj.SetAttribute("Type", grm.m_Type)
                    oElemObj.SetAttribute("ID", m_MagID.GenID)
                    oElemObj.InnerText = ""
                    oElem2.AppendChild(oElemObj)
                End If
                oElem.AppendChild(oElem2)
            Next
        End If


        Return oElem

    End Function

    ''' <summary>
    ''' Builds a Function element with the same layout as Xml_MemAttr. When m_MagTravelID reports
    ''' the name as a loop step, a new loop ID is set, and PharseLotXml_Function then detects it and
    ''' adds the loop's grammar entries. Function-typed vars get no default content, so a new step
    ''' has no nested steps.
    ''' </summary>
    Public Function Xml_MemFunction(ByVal grmItem As GrmItem) As XmlNode
        Dim oTempXmlDoc As New XmlDocument()
        Dim filePath As String = AppDomain.CurrentDomain.BaseDirectory() + "\\TempMemory.xml"
        Dim oElem As XmlElement

        oTempXmlDoc.Load(filePath)

        oElem = oTempXmlDoc.CreateElement("Function")
        oElem.SetAttribute("Name", grmItem.m_Name)
        oElem.SetAttribute("ID", m_MagID.GenID)

        If m_MagTravelID.IsTravelFun(grmItem.m_Name) Then
            oElem.SetAttribute("TravelID", m_MagTravelID.GenTravelID())
        End If

        If Not grmItem.m_Vars Is Nothing Then
            For Each oVar As GrmVar In grmItem.m_Vars

                Dim oElem2 = oTempXmlDoc.CreateElement("Var")
                oElem2.SetAttribute("Name", oVar.m_Name)
                oElem2.SetAttribute("AcceptType", oVar.m_AcceptType)
                oElem2.SetAttribute("ID", m_MagID.GenID)
                If oVar.m_AcceptType = "Number" Then
                    Dim oElemObj = oTempXmlDoc.CreateElement("Object")
                    Dim grm As GrmItem = m_GrmDic("数字")
                    oElemObj.SetAttribute("Name", grm.m_Name)
                    oElemObj.SetAttribute("Type", grm.m_Type)
                    oElemObj.SetAttribute("ID", m_MagID.GenID)
                    oElemObj.InnerText = "1"
                    oElem2.AppendChild(oElemObj)
                End If
                If oVar.m_AcceptType = "String" Then
                    Dim oElemObj = oTempXmlDoc.CreateElement("Object")
                    Dim grm As GrmItem = m_GrmDic("文本")
                    oElemObj.SetAttribute("Name", grm.m_Name)
                    oElemObj.SetAttribute("Type", grm.m_Type)
                    oElemObj.SetAttribute("ID", m_MagID.GenID)
                    oElemObj.InnerText = ""
                    oElem2.AppendChild(oElemObj)
                End If
                If oVar.m_AcceptType = "Range" Then
                    Dim oElemObj = oTempXmlDoc.CreateElement("Object")
                    Dim grm As GrmItem = m_GrmDic("单元格")
                    oElemObj.SetAttribute("Name", grm.m_Name)
                    oElemObj.SetAttribute("Type", grm.m_Type)
                    oElemObj.SetAttribute("ID", m_MagID.GenID)
                    oElemObj.InnerText = ""
                    oElem2.AppendChild(oElemObj)
                End If
                oElem.AppendChild(oElem2)
            Next
        End If


        Return oElem

    End Function

    Public Function SaveToXml()
        Dim bSuccess As Boolean = False

        ' Writes to m_LotXmlFilePath, the file that was loaded. A file created from
        ' GetNewLotFormatString meets the preconditions below. Errors from Load or Save are not
        ' caught here.
        Dim filePath As String = m_LotXmlFilePath
        Dim oTempXmlDoc As New XmlDocument()
        Dim RootNode As XmlNode
        Dim oElem As XmlElement

        oTempXmlDoc.XmlResolver = Nothing
        oTempXmlDoc.Load(filePath)
        RootNode = oTempXmlDoc.SelectSingleNode("/Ixdeto")
        ' RemoveAll also drops the root's attributes and any comments in the file. Only the
        ' Version element and the steps held in memory are written back. The XML declaration, and
        ' so the encoding, is kept from the file that is loaded here. The file must already exist
        ' and have a /Ixdeto root.
        RootNode.RemoveAll()

        oElem = oTempXmlDoc.CreateElement("Version")
        oElem.SetAttribute("Value", "1.0.1")
        RootNode.AppendChild(oElem)

        SaveToXml_FuncionList(RootNode, m_LotXmlFunList)

        oTempXmlDoc.Save(filePath)

    End Function
    Public Function SaveToXml_FuncionList(ByVal rootNode As XmlNode, ByVal funList As List(Of ShowFunction))
        If funList Is Nothing Then
            Return 0
        End If

        For Each oFun As ShowFunction In funList
            SaveToXml_Function(rootNode, oFun)
        Next

    End Function

    ''' <summary>
    ''' Writes a step and, recursively, its content, mirroring PharseLotXml_Function. Info items are
    ''' not saved, because loading rebuilds them from the grammar template. Each Var item becomes a
    ''' Var element holding its set text, its nested steps, or its Object and Attr entries, chosen
    ''' by m_VarType. A Var element is written even when empty, so its ID is kept.
    ''' </summary>
    Public Function SaveToXml_Function(ByVal rootNode As XmlNode, ByVal shFun As ShowFunction)
        Dim newOwnerDoc As XmlDocument = rootNode.OwnerDocument
        Dim oElem As XmlElement = newOwnerDoc.CreateElement("Function")
        oElem.SetAttribute("Name", shFun.m_Name)
        oElem.SetAttribute("ID", shFun.m_ID)
        If shFun.m_TravelID <> "" Then
            oElem.SetAttribute("TravelID", shFun.m_TravelID)
        End If
        rootNode.AppendChild(oElem)

        For Each oItem As ShowFunctionItem In shFun.itemList

            Select Case oItem.m_ItemClass
                Case shItemClass.Info
                Case shItemClass.Var
                    Dim oElem2 = newOwnerDoc.CreateElement("Var")
                    oElem2.SetAttribute("Name", oItem.m_Name)
                    oElem2.SetAttribute("AcceptType", Grammar.GrmITypeToString(oItem.m_VarType))
                    oElem2.SetAttribute("ID", oItem.m_VarID)
                    oElem.AppendChild(oElem2)
                    Select Case oItem.m_VarType
                        Case GrmIType.tSet
                            oElem2.InnerText = oItem.SetText
                        Case GrmIType.tFunction
                            SaveToXml_FuncionList(oElem2, oItem.funList)
                        Case Else
                            SaveToXml_VarList(oElem2, oItem.varList)
                    End Select
            End Select
        Next
    End Function

    ''' <summary>
    ''' A Nothing list writes nothing, matching the Nothing that PharseLotXml_ObjAttr_All stores for
    ''' an empty Var.
    ''' </summary>
    Public Function SaveToXml_VarList(ByVal rootNode As XmlNode, ByVal varList As List(Of ShowObjectAttr))
        If varList Is Nothing Then
            Return 0
        End If

        For Each oVar As ShowObjectAttr In varList
            SaveToXml_Var(rootNode, oVar)
        Next
    End Function
    ''' <summary>
    ''' An entry marked neither Object nor Attr writes nothing.
    ''' </summary>
    Public Function SaveToXml_Var(ByVal rootNode As XmlNode, ByVal shObj As ShowObjectAttr)
        If shObj.ObjectOrAttr = "Object" Then
            SaveToXml_Object(rootNode, shObj)
        End If

        If shObj.ObjectOrAttr = "Attr" Then
            SaveToXml_Attr(rootNode, shObj)
        End If
    End Function
    ''' <summary>
    ''' Writes the same Name, Type and ID attributes and text that PharseLotXml_Obj reads back. Type
    ''' comes from m_DataType through GrmITypeToString.
    ''' </summary>
    Public Function SaveToXml_Object(ByVal rootNode As XmlNode, ByVal shObj As ShowObjectAttr)
        Dim newOwnerDoc As XmlDocument = rootNode.OwnerDocument
        Dim oElem As XmlElement = newOwnerDoc.CreateElement("Object")
        oElem.SetAttribute("Name", shObj.m_Name)
        oElem.SetAttribute("Type", Grammar.GrmITypeToString(shObj.m_DataType))
        oElem.SetAttribute("ID", shObj.m_ID)
        oElem.InnerText = shObj.ObjectValue
        rootNode.AppendChild(oElem)


    End Function
    ''' <summary>
    ''' Info items are skipped. Each Var item becomes a Var element containing its Object and Attr
    ''' entries, matching what PharseLotXml_Attr reads for vars that are not sets.
    ''' </summary>
    Public Function SaveToXml_Attr(ByVal rootNode As XmlNode, ByVal shObj As ShowObjectAttr)
        Dim newOwnerDoc As XmlDocument = rootNode.OwnerDocument
        Dim oElem As XmlElement = newOwnerDoc.CreateElement("Attr")
        oElem.SetAttribute("Name", shObj.m_Name)
        oElem.SetAttribute("Type", Grammar.GrmITypeToString(shObj.m_DataType))
        oElem.SetAttribute("ID", shObj.m_ID)
        rootNode.AppendChild(oElem)

        For Each oItem As ShowObjectAttrItem In shObj.itemList
            Select Case oItem.m_ItemClass
                Case shItemClass.Info
                Case shItemClass.Var
                    Dim oElem2 = newOwnerDoc.CreateElement("Var")
                    oElem2.SetAttribute("Name", oItem.m_Name)
                    oElem2.SetAttribute("AcceptType", Grammar.GrmITypeToString(oItem.m_VarType))
                    oElem2.SetAttribute("ID", oItem.m_VarID)
                    oElem.AppendChild(oElem2)
                    SaveToXml_VarList(oElem2, oItem.varList)
            End Select
        Next

    End Function
End Class
