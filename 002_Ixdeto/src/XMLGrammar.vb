' Loads a grammar XML file into a caller-supplied dictionary of GrmItem keyed by item name, and
' converts type names between strings, GrmIType values and user-facing labels. ReadGrammar reads
' four fixed top-level sections in turn. ReadGrmSection builds one GrmItem per non-comment child
' and hands each Vars, Limits, LimitAttrs and Checks child to the matching reader, which appends
' to a list on that item. Items are inserted with Dictionary.Add, so a name repeated within or
' across sections throws. A required attribute that is missing throws when its Value is read. The
' lookup helpers afterwards match an item's vars by trimmed name.
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Shared helpers only; no state is kept between calls, and all results go into the GrmItem objects
''' and the dictionary passed in.
''' </summary>
Public Class Grammar
    Public Shared Function ReadGrammar(ByVal GrammerFilePath As String, ByRef grmDic As Dictionary(Of String, GrmItem)) As Boolean
        Dim xmlDocument As New XmlDocument
        ' With no resolver, loading does not fetch external resources such as DTDs or entities
        ' referenced by the file.
        xmlDocument.XmlResolver = Nothing
        xmlDocument.Load(GrammerFilePath) '重新加载
        ' grmDic is only added to, never cleared, so entries from an earlier load stay; loading a
        ' file twice into the same dictionary throws on the first repeated name.
        ReadGrmSection("/Ixdeto/FrameGrammar", xmlDocument, grmDic)
        ReadGrmSection("/Ixdeto/OperateGrammar", xmlDocument, grmDic)
        ReadGrmSection("/Ixdeto/ObjectGrammar", xmlDocument, grmDic)
        ReadGrmSection("/Ixdeto/AttributeGrammar", xmlDocument, grmDic)
        xmlDocument = Nothing
    End Function

    Public Shared Function ReadGrmSection(ByVal SectionName As String, ByVal xmlDocument As XmlDocument, ByRef grmDic As Dictionary(Of String, GrmItem)) As Boolean
        Dim chNode As XmlNode
        Dim nodes As XmlNodeList
        ' The path is absolute, so only top-level sections under Ixdeto are read. If no element
        ' matches, nothing is added.
        For Each node As XmlNode In xmlDocument.SelectNodes(SectionName)
            ' BigType and BigTypeCn are required on each section element and are copied onto every
            ' item read from it.
            Dim sBigType As String = node.Attributes("BigType").Value
            Dim sBigTypeCn As String = node.Attributes("BigTypeCn").Value
            nodes = node.ChildNodes
            For i As Integer = 0 To nodes.Count - 1
                chNode = nodes.Item(i)
                ' Only comment nodes are skipped; every other child must carry Type, Name and
                ' Title attributes.
                If chNode.NodeType <> XmlNodeType.Comment Then '注释部分跳过
                    Dim item As New GrmItem
                    item.m_Vars = Nothing
                    item.m_Limits = Nothing
                    item.m_MainBodyTypes = Nothing
                    item.m_BigType = sBigType
                    item.m_BigTypeCn = sBigTypeCn
                    item.m_Type = chNode.Attributes("Type").Value
                    item.m_Name = chNode.Attributes("Name").Value
                    item.m_Title = chNode.Attributes("Title").Value
                    If chNode.Attributes("ToolTip") IsNot Nothing Then
                        item.m_ToolTip = chNode.Attributes("ToolTip").Value
                    End If
                    ' Children are handled in document order. If Strs appears more than once, the
                    ' last one wins; MainBody types accumulate in order, and repeated Vars or
                    ' Limits blocks append to the same list.
                    For Each chchNode As XmlNode In chNode.ChildNodes
                        If chchNode.Name = "Strs" Then
                            item.m_Strs = chchNode.InnerText
                        End If
                        If chchNode.Name = "MainBody" Then
                            If item.m_MainBodyTypes Is Nothing Then item.m_MainBodyTypes = New List(Of String)
                            Dim bodyType As String = chchNode.Attributes("Type").Value
                            item.m_MainBodyTypes.Add(bodyType)
                        End If
                        If chchNode.Name = "Vars" Then ReadVars(chchNode, item)
                        If chchNode.Name = "Limits" Then ReadLimits(chchNode, item)
                        If chchNode.Name = "LimitAttrs" Then ReadLimitAttrs(chchNode, item)
                        If chchNode.Name = "Checks" Then ReadChecks(chchNode, item)
                    Next
                    ' Nothing also compares equal to "" here, so an item without a Strs child
                    ' falls back to its name: Name="Sum" gives m_Strs "Sum".
                    If item.m_Strs = "" Then item.m_Strs = item.m_Name
                    item.bShow = True
                    item.bDynamic = False
                    ' A name already in the dictionary raises ArgumentException, which stops the
                    ' whole load.
                    grmDic.Add(item.m_Name, item)
                End If
            Next
        Next
        nodes = Nothing
        chNode = Nothing
    End Function
 
    ''' <summary>
    ''' Each non-comment child of Vars becomes a GrmVar that needs Name and AcceptType. m_Vars is
    ''' created only when absent, so several Vars blocks merge into one list.
    ''' </summary>
    Public Shared Function ReadVars(ByVal varsNode As XmlNode, ByRef grm As GrmItem) As Boolean
        If grm.m_Vars Is Nothing Then grm.m_Vars = New List(Of GrmVar)
        Dim chNode As XmlNode
        Dim varList As XmlNodeList = varsNode.ChildNodes
        For i As Integer = 0 To varList.Count - 1
            chNode = varList.Item(i)
            If chNode.NodeType <> XmlNodeType.Comment Then
                Dim item As New GrmVar
                item.m_Name = chNode.Attributes("Name").Value
                item.m_AcceptType = chNode.Attributes("AcceptType").Value
                ' The InnerText of every child node, comments included, becomes an accepted value;
                ' a var with no children keeps m_Accepts as Nothing, not an empty list.
                If chNode.HasChildNodes = True Then
                    item.m_Accepts = New List(Of String)
                    For Each chchNode As XmlNode In chNode.ChildNodes
                        item.m_Accepts.Add(chchNode.InnerText)
                    Next
                Else
                    item.m_Accepts = Nothing
                End If
                grm.m_Vars.Add(item)
            End If
        Next
        varList = Nothing
        chNode = Nothing
    End Function

    Public Shared Function ReadLimits(ByVal limitsNode As XmlNode, ByRef grm As GrmItem) As Boolean

        If grm.m_Limits Is Nothing Then grm.m_Limits = New List(Of GrmLimitVar)
        Dim chNode As XmlNode
        Dim limitList As XmlNodeList = limitsNode.ChildNodes
        '* 限制变量定义
        '*     <Limits>
        '*         <Limit VarName="Project">
        '*             <base VarName="office" Type="Single"/>
        '*             <me AcceptType="Function">
        '*                 <Accept>Set</Accept>
        '*                 <Accept>Object</Accept>
        '*             </me>
        '*         </Limit>
        '*         <Limit>...</Limit>
        '*     </Limits>
        '*     创建变量声明时同时约定被声明变量的类型（AcceptType）
        '* 如声明时没有做，后面可以用附加说明解决 如 VlookUp(A1,计算区域，Range)
        For i As Integer = 0 To limitList.Count - 1
            chNode = limitList.Item(i)
            If chNode.NodeType <> XmlNodeType.Comment Then
                Dim item As New GrmLimitVar
                item.tarName = chNode.Attributes("VarName").Value
                item.rule = New GrmVar
                item.baseNames = New List(Of String)
                item.baseTypes = New List(Of String)
                ' The first pass gathers every base child into two lists filled in step, so
                ' baseNames(i) and baseTypes(i) describe the same base. With the sample above,
                ' that gives ["office"] and ["Single"].
                For Each chchNode As XmlNode In chNode.ChildNodes
                    If chchNode.Name = "base" Then
                        item.baseNames.Add(chchNode.Attributes("VarName").Value)
                        item.baseTypes.Add(chchNode.Attributes("Type").Value)
                    End If
                Next
                ' Only the first me element is used (Exit For); with the sample, the rule is named
                ' Project with AcceptType Function and accepts [Set, Object]. Without a me child,
                ' the rule keeps Nothing for its name and AcceptType.
                For Each chchNode As XmlNode In chNode.ChildNodes
                    If chchNode.Name = "me" Then
                        item.rule.m_Name = item.tarName
                        item.rule.m_AcceptType = chchNode.Attributes("AcceptType").Value
                        If chchNode.HasChildNodes = True Then
                            item.rule.m_Accepts = New List(Of String)
                            For Each chchchNode As XmlNode In chchNode.ChildNodes
                                item.rule.m_Accepts.Add(chchchNode.InnerText)
                            Next
                        Else
                            item.rule.m_Accepts = Nothing
                        End If
                        Exit For
                    End If
                Next
                grm.m_Limits.Add(item)
            End If
        Next
        limitList = Nothing
        chNode = Nothing
    End Function

    Public Shared Function ReadLimitAttrs(ByVal limitsNode As XmlNode, ByRef grm As GrmItem) As Boolean
        If grm.m_LimitAttrs Is Nothing Then grm.m_LimitAttrs = New List(Of GrmLimitAttr)
        Dim chNode As XmlNode
        Dim limitList As XmlNodeList = limitsNode.ChildNodes
        For i As Integer = 0 To limitList.Count - 1
            '      <LimitAttrs>
            '      <Limit VarName="Object">
            '          <Attr>Project</Attr>
            '          <Attr>WorkSheet</Attr>
            '          <Attr>Value</Attr> '......
            '      </Limit>
            '      .....更多 
            '      </LimitAttrs>
            chNode = limitList.Item(i)
            If chNode.NodeType <> XmlNodeType.Comment Then
                Dim item As New GrmLimitAttr
                item.tarName = chNode.Attributes("VarName").Value
                ' Deep is required and is stored as the raw attribute string, with no conversion
                ' to a number.
                item.deep = chNode.Attributes("Deep").Value
                item.attrs = New List(Of String)
                For Each chchNode As XmlNode In chNode.ChildNodes
                    If chchNode.Name = "Attr" Then
                        item.attrs.Add(chchNode.InnerText)
                    End If
                Next
                grm.m_LimitAttrs.Add(item)
            End If
        Next
        limitList = Nothing
        chNode = Nothing
    End Function


    ''' <summary>
    ''' Each non-comment child of Checks gives one GrmCheck. Only its base children are read, into
    ''' parallel name and type lists; attributes on the Check element itself are not read.
    ''' </summary>
    Public Shared Function ReadChecks(ByVal limitsNode As XmlNode, ByRef grm As GrmItem) As Boolean
        If grm.m_Checks Is Nothing Then grm.m_Checks = New List(Of GrmCheck)
        Dim chNode As XmlNode
        Dim limitList As XmlNodeList = limitsNode.ChildNodes
        For i As Integer = 0 To limitList.Count - 1
            chNode = limitList.Item(i)
            If chNode.NodeType <> XmlNodeType.Comment Then
                Dim item As New GrmCheck
                item.ckNames = New List(Of String)
                item.ckTypes = New List(Of String)
                For Each chchNode As XmlNode In chNode.ChildNodes
                    If chchNode.Name = "base" Then
                        item.ckNames.Add(chchNode.Attributes("VarName").Value)
                        item.ckTypes.Add(chchNode.Attributes("Type").Value)
                    End If
                Next
                grm.m_Checks.Add(item)
            End If
        Next
        limitList = Nothing
        chNode = Nothing
    End Function

    ''' <summary>
    ''' Exact match on the listed names; anything else, including Nothing, lowercase spellings or an
    ''' empty string, maps to tNone.
    ''' </summary>
    Public Shared Function StringToGrmIType(ByVal str As String) As GrmIType
        '"Function", "Set", "Object", "Range", "Number", "String", "Variant", "Express"
        Select Case str
            Case "Function" : Return GrmIType.tFunction
            Case "Set" : Return GrmIType.tSet
            Case "Object" : Return GrmIType.tObject
            Case "Range" : Return GrmIType.tRange
            Case "Number" : Return GrmIType.tNumber
            Case "String" : Return GrmIType.tString
            Case "Variant" : Return GrmIType.tVariant
            Case "Express" : Return GrmIType.tExpress
            Case "Color" : Return GrmIType.tColor
            Case "Bool" : Return GrmIType.tBool
            Case Else : Return GrmIType.tNone
        End Select
    End Function

    Public Shared Function GrmITypeToString(ByVal t As GrmIType) As String
        'tFunction = 0  '函数' 
        'tSet = 1       '选项
        'tObject = 2    '对象
        'tRange = 3     '区域
        'tNumber = 4    '数字
        'tString = 5    '文字
        'tVariant = 6   '数字或文字'
        'tExpress = 7   '表达式
        'tColor = 8     '颜色
        'tBool = 9      '真假
        'tNone = 10     '无类型 不分类

        Dim t_str As String = ""
        Dim t_array(,) As Object
        ' Each row pairs a name with its enum value. For every listed name s, StringToGrmIType(s)
        ' is the value paired with it here, so converting a member to text and back gives the same
        ' member.
        t_array = New Object(,) {{"Function", GrmIType.tFunction}, {"Set", GrmIType.tSet}, {"Object", GrmIType.tObject}, {"Range", GrmIType.tRange}, {"Number", GrmIType.tNumber}, {"String", GrmIType.tString}, {"Variant", GrmIType.tVariant}, {"Express", GrmIType.tExpress}, {"Color", GrmIType.tColor}, {"Bool", GrmIType.tBool}, {"", GrmIType.tNone}}
        ' UBound on a two-dimensional array gives the first dimension's bound (10), so all eleven
        ' rows are scanned; tNone and any value missing from the table both return an empty
        ' string.
        For i As Integer = 0 To UBound(t_array)
            If t_array(i, 1) = t Then Return t_array(i, 0)
        Next
        Return t_str
    End Function


    Public Shared Function GrmITypeToUserTip(ByVal t As GrmIType) As String
        'tFunction = 0  '函数' 
        'tSet = 1       '选项
        'tObject = 2    '对象
        'tRange = 3     '区域
        'tNumber = 4    '数字
        'tString = 5    '文字
        'tVariant = 6   '数字或文字'
        'tExpress = 7   '表达式
        'tColor = 8     '颜色
        'tBool = 9      '真假
        'tNone = 10     '无类型 不分类

        Dim t_str As String = ""
        Dim t_array(,) As Object
        ' Same scan as GrmITypeToString, but the rows hold the labels shown to users; tRange gets
        ' a cell label instead of the word Range.
        t_array = New Object(,) {{"函数", GrmIType.tFunction}, {"选项", GrmIType.tSet}, {"对象", GrmIType.tObject}, {"单元格", GrmIType.tRange}, {"数字", GrmIType.tNumber}, {"文本", GrmIType.tString}, {"数字或文本", GrmIType.tVariant}, {"特殊表达式", GrmIType.tExpress}, {"颜色", GrmIType.tColor}, {"真假", GrmIType.tBool}, {"", GrmIType.tNone}}
        For i As Integer = 0 To UBound(t_array)
            If t_array(i, 1) = t Then Return t_array(i, 0)
        Next
        Return t_str
    End Function

    ''' <summary>
    ''' Chains the two conversions, so "Range" yields the tRange label, while an unknown name goes
    ''' through tNone and yields an empty string.
    ''' </summary>
    Public Shared Function StringToUserTip(ByVal str As String) As String
        Dim tip As String = ""
        Dim t As GrmIType = StringToGrmIType(str)
        tip = GrmITypeToUserTip(t)
        Return tip
    End Function

    ''' <summary>
    ''' Both sides are trimmed before comparing, so " A1 " finds a var named "A1"; the first match
    ''' in list order is returned, or Nothing when the item has no vars or none match.
    ''' </summary>
    Public Shared Function GetGrmVar(ByVal item As GrmItem, ByVal str As String) As GrmVar
        If item.m_Vars Is Nothing Then Return Nothing
        For Each v As GrmVar In item.m_Vars
            If v.m_Name.Trim = str.Trim Then Return v
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Scans the whole list without stopping early and returns True if any trimmed name matches;
    ''' this gives the same answer as testing GetGrmVar for Nothing.
    ''' </summary>
    Public Shared Function isVar(ByVal item As GrmItem, ByVal str As String)
        If item.m_Vars Is Nothing Then Return False
        Dim is_var As Boolean = False
        For Each v As GrmVar In item.m_Vars
            If v.m_Name.Trim = str.Trim Then
                is_var = True
            End If
        Next
        Return is_var
    End Function

    ''' <summary>
    ''' True only when a var with the trimmed name has AcceptType exactly "Function"; a matching var
    ''' of any other type gives False.
    ''' </summary>
    Public Shared Function isVar_Function(ByVal item As GrmItem, ByVal str As String)
        Dim is_var As Boolean = False
        For Each v As GrmVar In item.m_Vars
            If v.m_Name.Trim = str.Trim Then
                If v.m_AcceptType = "Function" Then
                    is_var = True
                End If
            End If
        Next
        Return is_var
    End Function
End Class

''' <summary>
''' m_AcceptType keeps the raw string from the file; StringToGrmIType turns it into an enum value
''' when needed.
''' </summary>
Public Class GrmVar
    Public m_Name As String
    Public m_AcceptType As String
    Public m_Accepts As List(Of String)
End Class

Public Class GrmLimitVar
    '<Limits>
    '<Limit VarName="Project">
    '    <base VarName="office" Type="Single"/>
    '    <me AcceptType="Function">
    '        <Accept>Set</Accept>
    '        <Accept>Object</Accept>
    '    </me>
    '</Limit> 
    '</Limits>
    Public baseNames As List(Of String)
    ''' <summary>
    ''' Kept parallel to baseNames: entry i of each list comes from the same base element.
    ''' </summary>
    Public baseTypes As List(Of String)
    Public tarName As String
    Public rule As GrmVar
End Class

Public Class GrmLimitAttr
    '<LimitAttrs>
    '<Limit VarName="Object">
    '   <Attr>Project</Attr>
    '   <Attr>WorkSheet</Attr>
    '</Limit>
    '</LimitAttrs>
    Public tarName As String
    Public deep As String
    Public attrs As List(Of String)
End Class

Public Class GrmCheck
    '<Checks>
    '<Check>
    '    <base VarName="office" Type="Single"/>
    '</Check>
    '</Checks>
    Public ckNames As List(Of String)
    Public ckTypes As List(Of String)
End Class

''' <summary>
''' Each list field stays Nothing unless the file gave the matching child element, so readers must
''' test for Nothing before iterating.
''' </summary>
Public Class GrmItem
    Public m_Name As String
    Public m_Title As String
    Public m_Strs As String
    Public m_ToolTip As String
    Public m_Type As String
    Public m_BigType As String
    Public m_BigTypeCn As String
    Public m_Vars As List(Of GrmVar)
    Public m_Limits As List(Of GrmLimitVar)
    Public m_LimitAttrs As List(Of GrmLimitAttr)
    Public m_Checks As List(Of GrmCheck)
    Public m_MainBodyTypes As List(Of String)

    ''' <summary>
    ''' Every item loaded from the file starts with bShow True and bDynamic False.
    ''' </summary>
    Public bShow As Boolean
    Public bDynamic As Boolean
End Class
