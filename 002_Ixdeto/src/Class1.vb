''' <summary>
''' Holds a display tree of functions, their variable or attribute items and the objects those items
''' expand into, plus two ID registries. ShowFunction owns ShowFunctionItem entries. Each entry can
''' nest further ShowFunction lists through funList or ShowObjectAttr objects through varList, and
''' ShowObjectAttrItem.varList leads back to ShowObjectAttr, so the nesting can go to any depth;
''' parent fields point back up the tree. MagID issues hyphenated random string IDs and keeps them
''' unique through one dictionary shared by AddID, GenID and Clear. MagTravelID remembers the
''' highest TravelID read from XML nodes so that GenTravelID can propose the next one.
''' </summary>
Public Class ShowFunction
    Public m_Name As String
    Public m_ID As String                               '单元ID
    Public m_bSelected As Boolean                       '是否选中
    Public m_nDeep As Integer                       '层次
    Public m_TravelID As String        '遍历ID
    Public itemList As List(Of ShowFunctionItem)
    Public parent As ShowFunctionItem                   '父节点
    Public ctlFrm                                       '控件列表


    ''' <summary>
    ''' Counts only items whose class is Var, so attribute entries in the same list are skipped; an
    ''' itemList of Nothing gives 0.
    ''' </summary>
    Public Function GetVarCount() As Integer
        Dim n As Integer = 0
        If itemList Is Nothing Then Return 0
        For Each item As ShowFunctionItem In itemList
            If item.m_ItemClass = shItemClass.Var Then
                n += 1
            End If
        Next
        Return n
    End Function
    ''' <summary>
    ''' Scans in list order and returns the first Var item whose name equals varName, so a later Var
    ''' with the same name is never returned here; it gives Nothing when the list is Nothing or
    ''' nothing matches. And does not short-circuit, so names are compared even for non-Var items.
    ''' </summary>
    Public Function GetVarByName(ByVal varName As String) As ShowFunctionItem
        If itemList Is Nothing Then Return Nothing
        For Each item As ShowFunctionItem In itemList
            If item.m_ItemClass = shItemClass.Var And item.m_Name = varName Then
                Return item
            End If
        Next
        Return Nothing
    End Function

End Class

Public Class ShowFunctionItem
    Public m_Name As String                             '类名称
    Public m_ItemClass As shItemClass                   '类别（属性/变量）
    Public InfoText As String
    Public m_VarID As String                            '变量名称前缀
    Public m_VarType As GrmIType                        '变量，属性的类型
    Public SetText As String
    Public setList As List(Of String)                   '属性可选列表 如果变量类型为Set
    Public varList As List(Of ShowObjectAttr)             '变量或属性即可以为：单变量，也可以为Object 
    Public funList As List(Of ShowFunction)              '参数或属性函数
    Public parent As ShowFunction
    Public ctl                                          '关联控件句柄
End Class

Public Class ShowObjectAttr
    Public m_Name As String
    Public m_ID As String                               '单元ID
    Public m_bSelected As Boolean                       '是否选中
    Public m_DataType As GrmIType

    Public ObjectOrAttr As String                       '  Object(VarList, ObjectOrAtt, InfoText)
    Public ObjectValue As String
    Public itemList As List(Of ShowObjectAttrItem)                  '可能为Function(ParamList, FunName, InfoText)
    Public parent                                       '父节点
    Public ctlFrm                                       '控件列表             

    Public Function GetVarCount() As Integer
        Dim n As Integer = 0
        If itemList Is Nothing Then Return 0
        For Each item As ShowObjectAttrItem In itemList
            If item.m_ItemClass = shItemClass.Var Then
                n += 1
            End If
        Next
        Return n
    End Function
    Public Function GetVarByName(ByVal varName As String) As ShowObjectAttrItem
        If itemList Is Nothing Then Return Nothing
        For Each item As ShowObjectAttrItem In itemList
            If item.m_ItemClass = shItemClass.Var And item.m_Name = varName Then
                Return item
            End If
        Next
        Return Nothing
    End Function
End Class

Public Class ShowObjectAttrItem
    Public m_Name As String                             '类名称
    Public m_ItemClass As shItemClass                   '类别（属性/变量）
    Public InfoText As String
    Public m_VarID As String                            '变量名称前缀
    Public m_VarType As GrmIType                        '变量，属性的类型
    Public SetText As String
    Public setList As List(Of String)                   '属性可选列表 如果变量类型为Set
    Public varList As List(Of ShowObjectAttr)             '变量或属性即可以为：单变量，也可以为Object 
    Public parent As ShowObjectAttr
    Public ctl                                          '关联控件句柄
End Class


''' <summary>
''' Every ID handed out by GenID or passed to AddID is stored as both key and value in m_dic, and
''' GenID never returns a string already stored there.
''' </summary>
Public Class MagID
    Private m_dic As Dictionary(Of String, String) = Nothing
    Private m_instance As MagID = Nothing
    ReadOnly Property Instance As MagID
        Get
            If m_instance Is Nothing Then
                If m_dic Is Nothing Then
                    m_dic = New Dictionary(Of String, String)
                End If
                m_instance = New MagID
            End If
            Return m_instance
        End Get
    End Property

    Public Function InitDic()
        If m_dic Is Nothing Then
            m_dic = New Dictionary(Of String, String)
        End If
    End Function
    ''' <summary>
    ''' Marks an ID made elsewhere as taken so GenID cannot issue it; adding one already present is
    ''' ignored instead of throwing.
    ''' </summary>
    Public Function AddID(ByVal str As String)
        InitDic()
        If Not m_dic.ContainsKey(str) Then
            m_dic.Add(str, str)
        End If
    End Function

    ''' <summary>
    ''' Random.Next excludes its upper bound, so the draws run 1 to 98 and 1 to 9998 and are joined
    ''' by a hyphen: 37 and 4120 give "37-4120". The first unused string is recorded before it is
    ''' returned.
    ''' </summary>
    Public Function GenID() As String
        InitDic()
        Dim str As String = ""
        Dim i As Integer
        ' One generator serves every call, so each call goes on with its sequence. The dictionary
        ' check skips IDs already taken.
        Static rm As Random = New Random()
        i = 0
        Do While True
            i += 1
            ' After 499 colliding draws (i takes the values 1 to 499 first), the search stops and
            ' an empty string comes back in place of an ID.
            If i >= 500 Then
                str = ""
                Return str
            End If
            Dim ss As String = rm.Next(1, 99).ToString + "-" + rm.Next(1, 9999).ToString
            If Not m_dic.ContainsKey(ss) Then
                m_dic.Add(ss, ss)
                str = ss
                Exit Do
            End If
        Loop
        Return str
    End Function

    ''' <summary>
    ''' Forgets every issued and registered ID, so any of them can be generated again.
    ''' </summary>
    Public Function Clear() As Integer
        If m_dic IsNot Nothing Then
            m_dic.Clear()
        End If
    End Function
End Class


Public Class MagTravelID
    Private m_dic As Dictionary(Of Integer, Integer) = Nothing
    Private m_MaxTravelID As Integer = 0
    Private m_instance As MagTravelID = Nothing
    ReadOnly Property Instance As MagTravelID
        Get
            If m_instance Is Nothing Then
                If m_dic Is Nothing Then
                    m_dic = New Dictionary(Of Integer, Integer)
                End If
                m_instance = New MagTravelID
            End If
            Return m_instance
        End Get
    End Property

    Public Function InitDic()
        If m_dic Is Nothing Then
            m_dic = New Dictionary(Of Integer, Integer)
        End If
    End Function

    ''' <summary>
    ''' True only for that exact name; other spellings, including ones with surrounding spaces, give
    ''' False.
    ''' </summary>
    Public Function IsTravelFun(ByVal funName As String) As Boolean
        If funName = "遍历" Then
            Return True
        End If
        Return False
    End Function

 
    ''' <summary>
    ''' Returns -1 through the early returns or the error handler when the node is Nothing, has no
    ''' attributes, lacks TravelID, or holds text that Convert.ToInt32 cannot parse. For example,
    ''' with the max at 3, TravelID="7" returns 7 and raises the max to 7.
    ''' </summary>
    Public Function DetectTravelID(ByVal FunXmlNode As System.Xml.XmlNode) As Integer

        On Error GoTo my_error
            If FunXmlNode.Attributes Is Nothing Then Return -1
            If FunXmlNode.Attributes("TravelID") Is Nothing Then Return -1
            Dim iTravelID As Integer = Convert.ToInt32(FunXmlNode.Attributes("TravelID").Value.ToString)

            If iTravelID > m_MaxTravelID Then
                m_MaxTravelID = iTravelID
            End If
            Return iTravelID
my_error:
        Return -1
    End Function


    ''' <summary>
    ''' The proposed value is not stored, so repeated calls return the same number until a node
    ''' carrying it passes through DetectTravelID; with nothing detected, the result is 1.
    ''' </summary>
    Public Function GenTravelID() As Integer
        Return (m_MaxTravelID + 1)

    End Function

    Public Function Clear() As Integer
        If m_dic IsNot Nothing Then
            m_dic.Clear()
        End If
        m_MaxTravelID = 0

    End Function

End Class
