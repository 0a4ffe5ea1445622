' Turns a tree of user-built ShowFunction operations into the source text of an Excel VBA macro.
' CreateVBACode asks CreateByFuncionList for the body and wraps it in a Sub. For each function,
' FindCmbFunction gathers its variables into a CombineFun, and FindMatchFun picks a Fun_* builder
' by name; the builder writes a template with bracketed placeholders such as [目标].
' CreateByFunction then fills each placeholder, either recursively from a nested function list or
' from an object/attribute chain built by CreateByVarList, CreateByObject and CreateByAttr. Errors
' pass through the shared m_ErrMsg, which is cleared at the start of CreateVBACode and checked
' after every function.
Imports Ixdeto.Global_Var

Public Class VBAGen

    ''' <summary>
    ''' Shared error slot: empty means no error so far. Builders write it, CreateByFuncionList stops
    ''' at the first non-empty value, and CreateVBACode copies it out to its caller.
    ''' </summary>
    Private Shared m_ErrMsg As String = ""

    ''' <summary>
    ''' 依据操作列表生成VBA 代码
    ''' </summary>
    ''' <param name="funList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateVBACode(ByVal funList As List(Of ShowFunction), ByRef errMsg As String) As String
        ' Cleared first, because the check in CreateByFuncionList would otherwise see a message
        ' left by an earlier generation and stop after the first function.
        m_ErrMsg = ""
        Dim str As String = CreateByFuncionList(funList)
        ' The body is wrapped in Sub Ixdeto_Main with On Error Resume Next, so a failing statement
        ' in the macro is skipped rather than halting it. On error the body is empty and the
        ' wrapper is still produced.
        str = "'本函数由Lotex自动生成 - 示例软件团队" & vbCrLf & vbCrLf & "Public Sub Ixdeto_Main()" & vbCrLf & _
            "On Error Resume Next " & vbCrLf & _
            str & vbCrLf & _
            "End Sub"

        errMsg = m_ErrMsg
        Return str

    End Function

    ''' <summary>
    ''' 依据操作列表生成VBA 代码
    ''' </summary>
    ''' <param name="funList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateByFuncionList(ByVal funList As List(Of ShowFunction)) As String
        Dim Str As String = ""
        ' A Nothing list counts as an error. An empty list returns an empty string and leaves no
        ' message.
        If funList Is Nothing Then
            m_ErrMsg = "请先添加操作函数！"
            Return ""
        End If
        For Each shFun As ShowFunction In funList
            ' Nested lists reach this loop again through CreateByFunction and share m_ErrMsg. An
            ' error deep inside therefore makes every enclosing level return an empty string as
            ' well.
            Str = Str & CreateByFunction(shFun)
            If m_ErrMsg.Length > 0 Then Return ""
        Next
        Return Str

    End Function


    ''' <summary>
    ''' 搜索合并函数
    ''' </summary>
    ''' <param name="shFun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FindCmbFunction(ByVal shFun As ShowFunction, ByRef cmbFun As CombineFun) As Boolean

        Dim isok As Boolean = False

        ' Fills the caller's cmbFun by reference, so FindMatchFun and later CreateByFunction work
        ' on the same object.
        cmbFun.FunName = shFun.m_Name
        ' Only loops carry an ID. Fun_ForEach appends it to the loop's counter and element names,
        ' so nested loops do not share variables.
        If shFun.m_Name = "遍历" Then cmbFun.TravelID = shFun.m_TravelID '遍历函数进行编号
        cmbFun.Vars = New List(Of CombineVar)

        ' Only Var-class items become variables. A tSet item stores the chosen option text in
        ' SetText. A tFunction item hits the empty branch and gets no CombineVar, because its text
        ' is filled in later by CreateByFunction. Any other type records its object and last
        ' attribute through MakeCmbVar.
        For Each shitem As ShowFunctionItem In shFun.itemList
            If shitem.m_ItemClass = shItemClass.Var Then
                If shitem.m_VarType = GrmIType.tSet Then
                    Dim cmbVar As New CombineVar
                    cmbVar.VarName = shitem.m_Name
                    cmbVar.ThisType = "Set"
                    cmbFun.Vars.Add(cmbVar)
                    cmbVar.SetText = shitem.SetText

                ElseIf shitem.m_VarType = GrmIType.tFunction Then
                ElseIf shitem.m_VarType <> GrmIType.tFunction Then
                    Dim cmbVar As New CombineVar
                    cmbVar.VarName = shitem.m_Name
                    cmbVar.ThisType = "Var"
                    cmbFun.Vars.Add(cmbVar)

                    '编辑变量的内容
                    MakeCmbVar(shitem.varList, cmbVar)
                End If
            End If
        Next

        '根据函数名称来创建VBA代码
        isok = FindMatchFun(cmbFun)

        Return isok

    End Function

    ''' <summary>
    ''' 编辑变量的内容
    ''' </summary>
    ''' <param name="varList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MakeCmbVar(ByVal varList As List(Of ShowObjectAttr), ByRef cmbVar As CombineVar)
        ' Scans the chain so that the last Object entry sets ObjectName/ObjectType and the last
        ' Attr entry decides LastAttrName/LastAttrType. The type therefore describes the result of
        ' the whole chain. For example, [单元格 A1, 的整行, 的值] leaves LastAttrName = 的值.
        ' FindCmbFunction ignores the return value.
        If varList Is Nothing Then Return 0
        Dim attrName As String = "" '属性名称
        Dim attrType As GrmIType = GrmIType.tNone '属性类型

        For Each showobj As ShowObjectAttr In varList
            If showobj.ObjectOrAttr = "Object" Then
                cmbVar.ObjectName = showobj.m_Name
                cmbVar.ObjectType = showobj.m_DataType
            End If
            If showobj.ObjectOrAttr = "Attr" Then
                attrName = showobj.m_Name
                attrType = showobj.m_DataType
            End If
        Next
        ' In a single-line If, both statements after the colon belong to the If. With no attribute
        ' in the chain, LastAttrName and LastAttrType keep their defaults, which Fun_ForEach and
        ' Fun_Set rely on.
        If attrName <> "" Then cmbVar.LastAttrName = attrName : cmbVar.LastAttrType = attrType
    End Function

    Public Shared Function CreateByFunction(ByVal shFun As ShowFunction) As String
        Dim Str As String = ""
        Dim cmbFun As New CombineFun
        ' If no builder matched or a validation failed, the function contributes nothing and no
        ' placeholders are filled.
        If FindCmbFunction(shFun, cmbFun) <> True Then Return ""

        Str = cmbFun.vbaText
        ' Each Var item fills the placeholder "[" & its name & "]". Replace changes every
        ' occurrence, so a placeholder used twice, such as [目标1] in the merged-first-cell test, is
        ' filled everywhere. A placeholder with no matching item stays in the output literally.
        For Each shItem As ShowFunctionItem In shFun.itemList
            If shItem.m_ItemClass = shItemClass.Var Then
                If shItem.m_VarType = GrmIType.tSet Then
                    ' A tSet item already chose the template inside the builder, so it has nothing
                    ' to substitute.
                    Continue For
                End If
                If shItem.m_VarType = GrmIType.tFunction Then
                    Dim funstr As String = CreateByFuncionList(shItem.funList)
                    ' The template places one tab before [动作] or [成立动作]. Adding a tab after each
                    ' line break indents the rest of the nested body to the same level.
                    funstr = Replace(funstr, vbCrLf, vbCrLf & vbTab)
                    Str = Replace(Str, "[" & shItem.m_Name & "]", funstr)
                Else
                    Dim varstr As String = CreateByVarList(shItem.varList)
                    Str = Replace(Str, "[" & shItem.m_Name & "]", varstr)
                End If

            End If
        Next


        Return Str

    End Function

    ''' <summary>
    ''' 依据变量列表生成VBA代码
    ''' </summary>
    ''' <param name="varList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateByVarList(ByVal varList As List(Of ShowObjectAttr)) As String
        ' Builds the expression left to right: an Object entry replaces str, and each Attr entry
        ' wraps the current str. For example, [单元格 "A1", 的整行, 的值] gives Range("A1"), then
        ' Range("A1").EntireRow, then Range("A1").EntireRow.Value. A later Object entry discards
        ' what came before it.
        If varList Is Nothing Then Return ""
        Dim str As String = ""
        For Each shobj As ShowObjectAttr In varList

            If shobj.ObjectOrAttr = "Object" Then
                str = CreateByObject(shobj)
            End If

            If shobj.ObjectOrAttr = "Attr" Then
                str = CreateByAttr(shobj, str)
            End If
        Next
        Return str
    End Function

    ''' <summary>
    ''' 依据对象生成代码
    ''' </summary>
    ''' <param name="shObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateByObject(ByVal shObj As ShowObjectAttr) As String
        ' Returns an empty string for anything that is not an Object entry.
        Dim str As String = ""
        If shObj.ObjectOrAttr = "Object" Then
            Dim cmbObect As New CombineObject
            cmbObect.ObjName = shObj.m_Name
            cmbObect.ObjValue = shObj.ObjectValue
            FindMatchObject(cmbObect)
            str = cmbObect.vbaText
            Return str
        End If
        Return str
    End Function

    ''' <summary>
    ''' 根据属性来生成代码
    ''' </summary>
    ''' <param name="shObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateByAttr(ByVal shObj As ShowObjectAttr, ByRef mainbody As String) As String
        ' mainbody is the expression built so far. It is read into MainBody here and not changed.
        Dim str As String = ""
        If shObj.ObjectOrAttr = "Attr" Then
            Dim cmbAttr As New CombineAttr
            cmbAttr.AttrName = shObj.m_Name
            cmbAttr.MainBody = mainbody

            ' The attribute template may hold its own placeholders. Each is filled from that
            ' item's own chain, so 的前N个字符 on Range("A1") with [目标] = 数字 3 becomes
            ' left(Range("A1"),3).
            FindMatchAttr(cmbAttr)
            str = cmbAttr.vbaText

            '接下来替换变量名称
            For Each shItem As ShowObjectAttrItem In shObj.itemList
                If shItem.m_ItemClass = shItemClass.Var Then
                    If shItem.m_VarType = GrmIType.tSet Then
                        Continue For
                    End If
                    ' Function-typed items are not expanded inside attributes, so their
                    ' placeholder stays in the text as written.
                    If shItem.m_VarType = GrmIType.tFunction Then
                    Else
                        Dim varstr As String = CreateByVarList(shItem.varList)
                        str = Replace(str, "[" & shItem.m_Name & "]", varstr)
                    End If
                End If
            Next


        End If
        Return str
    End Function

    Public Shared Function FindMatchFun(ByRef cmbFun As CombineFun) As Boolean
        Dim isok As Boolean = False
        ' Maps each operation name to its builder. Any other name leaves isok False.
        Select Case cmbFun.FunName
            Case "遍历"
                isok = Fun_ForEach(cmbFun)
            Case "判断"
                isok = Fun_IfElse(cmbFun)
            Case "设置"
                isok = Fun_Set(cmbFun)
            Case "复制单元格"
                isok = Fun_Copy(cmbFun)
            Case "剪切单元格"
                isok = Fun_Cut(cmbFun)
            Case "粘贴单元格"
                isok = Fun_Paste(cmbFun)
            Case "插入单元格"
                isok = Fun_InsertRange(cmbFun)
            Case "删除单元格"
                isok = Fun_DeleteRange(cmbFun)
            Case "合并单元格"
                isok = Fun_Merge(cmbFun)
            Case "合并单元格区间"
                isok = Fun_MergeArea(cmbFun)
            Case "取消合并单元格"
                isok = Fun_UnMerge(cmbFun)
            Case Else

        End Select

        Return isok
    End Function

    Public Shared Function FindMatchObject(ByRef cmbObect As CombineObject) As Boolean
        Dim tmp As Object
        ' Maps an object to a VBA expression. 单元格 puts ObjValue inside Range("..."), so A1:B3
        ' gives Range("A1:B3"). 数字 and 颜色 pass their value through verbatim. Names containing 当前,
        ' such as loop elements, go to DealForEachVars. Any other name leaves vbaText unchanged.
        ' The result is True in every case.
        Select Case cmbObect.ObjName
            Case "单元格"
                tmp = "Range(""" & cmbObect.ObjValue & """)"
                cmbObect.vbaText = CStr(tmp)
            Case "选中区域"
                cmbObect.vbaText = "Selection"
            Case "文本"
                ' Wraps the text in double quotes, doubling the quotes inside it.
                cmbObect.vbaText = """" & Replace(cmbObect.ObjValue, """", """""") & """"
            Case "数字"
                cmbObect.vbaText = cmbObect.ObjValue
            Case "颜色"
                cmbObect.vbaText = cmbObect.ObjValue
            Case Else
                If (cmbObect.ObjName.IndexOf("当前") >= 0) Then
                    '遍历单元格
                    cmbObect.vbaText = DealForEachVars.ConverToVBACode(cmbObect.ObjValue)
                End If

        End Select
        Return True
    End Function


    ''' <summary>
    ''' 匹配属性
    ''' </summary>
    ''' <param name="cmbAttr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FindMatchAttr(ByRef cmbAttr As CombineAttr) As Boolean
        Dim tmp As Object
        ' Each attribute wraps MainBody. Placeholders such as [目标1], [目标2], [目标], [序数] and [参数]
        ' are left for CreateByAttr to fill. An unknown attribute leaves vbaText unchanged and
        ' still returns True.
        Select Case cmbAttr.AttrName
            Case "的值"
                tmp = cmbAttr.MainBody & ".Value"
                cmbAttr.vbaText = CStr(tmp)
            Case "的字体颜色"
                tmp = cmbAttr.MainBody & ".Font.Color"
                cmbAttr.vbaText = CStr(tmp)
            Case "的背景颜色"
                tmp = cmbAttr.MainBody & ".Interior.Color"
                cmbAttr.vbaText = CStr(tmp)
            Case "的第N行第M个单元格"
                tmp = cmbAttr.MainBody & ".Cells([目标1],[目标2])"
                cmbAttr.vbaText = CStr(tmp)
            Case "中的第N个单元格"
                Dim tmpM, tmpN As String
                ' Converts a 1-based, row-major index into (row, column). For a range 3 columns
                ' wide and [序数] = 5: Int((5-1)/3)+1 = 2 and ((5-1) mod 3)+1 = 2, giving Cells(2,
                ' 2).
                tmpM = "Int( ([序数]-1) / " & cmbAttr.MainBody & ".Columns.Count)+1"
                tmpN = "Int( ([序数]-1) mod " & cmbAttr.MainBody & ".Columns.Count)+1"
                tmp = cmbAttr.MainBody & ".Cells(" & tmpM & " , " & tmpN & ")"
                cmbAttr.vbaText = CStr(tmp)
            Case "的上移N个单元格"
                ' A negative row offset moves up. The left move below uses a negative column
                ' offset in the same way.
                tmp = cmbAttr.MainBody & ".Offset(-[序数],0)"
                cmbAttr.vbaText = CStr(tmp)
            Case "的下移N个单元格"
                tmp = cmbAttr.MainBody & ".Offset([序数],0)"
                cmbAttr.vbaText = CStr(tmp)
            Case "的左移N个单元格"
                tmp = cmbAttr.MainBody & ".Offset(0,-[序数])"
                cmbAttr.vbaText = CStr(tmp)
            Case "的右移N个单元格"
                tmp = cmbAttr.MainBody & ".Offset(0,[序数])"
                cmbAttr.vbaText = CStr(tmp)
            Case "的整行"
                tmp = cmbAttr.MainBody & ".EntireRow"
                cmbAttr.vbaText = CStr(tmp)
            Case "的整列"
                tmp = cmbAttr.MainBody & ".EntireColumn"
                cmbAttr.vbaText = CStr(tmp)
            Case "的下方最后一个非空单元格"
                ' Starts at the last row of the column, addressed as Rows.Count inside the
                ' column's cells, and jumps up with xlUp to the lowest filled cell. The right-side
                ' variant does the same along the row with xlToLeft.
                tmp = cmbAttr.MainBody & ".EntireColumn.Cells(Rows.Count, 1).End(xlUp)"
                cmbAttr.vbaText = CStr(tmp)
            Case "的右侧最后一个非空单元格"
                tmp = cmbAttr.MainBody & ".EntireRow.Cells(1, Columns.Count).End(xlToLeft)"
                cmbAttr.vbaText = CStr(tmp)
            Case "的第N到第M个字符"
                ' The length is end − start + 1, so both ends are included. From 2 to 4 gives
                ' mid(x,2,3). The parentheses keep each placeholder's expression grouped.
                tmp = "mid(" & cmbAttr.MainBody & ",[目标1],([目标2])-([目标1])+1)"
                cmbAttr.vbaText = CStr(tmp)
            Case "的前N个字符"
                tmp = "left(" & cmbAttr.MainBody & ",[目标])"
                cmbAttr.vbaText = CStr(tmp)
            Case "的后N个字符"
                tmp = "right(" & cmbAttr.MainBody & ",[目标])"
                cmbAttr.vbaText = CStr(tmp)
            Case "的去除前后空格的文本"
                tmp = "trim(" & cmbAttr.MainBody & ")"
                cmbAttr.vbaText = CStr(tmp)
            Case "的字符长度"
                tmp = "len(" & cmbAttr.MainBody & ")"
                cmbAttr.vbaText = CStr(tmp)
            Case "的单元格个数"
                tmp = cmbAttr.MainBody & ".Cells.Count"
                cmbAttr.vbaText = CStr(tmp)
            Case "的单元格地址"
                tmp = cmbAttr.MainBody & ".Address"
                cmbAttr.vbaText = CStr(tmp)
            Case "的单元格行号"
                tmp = cmbAttr.MainBody & ".Row"
                cmbAttr.vbaText = CStr(tmp)
            Case "的单元格列号"
                tmp = cmbAttr.MainBody & ".Column"
                cmbAttr.vbaText = CStr(tmp)
            Case "+.."
                ' The arithmetic attributes append an operator without parentheses, so VBA
                ' precedence applies across a chain. "+.." then "*.." on X gives X+ p* q, which
                ' evaluates as X + (p*q).
                tmp = cmbAttr.MainBody & "+ [参数]"
                cmbAttr.vbaText = CStr(tmp)
            Case "-.."
                tmp = cmbAttr.MainBody & "- [参数]"
                cmbAttr.vbaText = CStr(tmp)
            Case "*.."
                tmp = cmbAttr.MainBody & "* [参数]"
                cmbAttr.vbaText = CStr(tmp)
            Case "/.."
                tmp = cmbAttr.MainBody & "/ [参数]"
                cmbAttr.vbaText = CStr(tmp)
            Case "求余数"
                tmp = cmbAttr.MainBody & " mod [参数]"
                cmbAttr.vbaText = CStr(tmp)
            Case "连接字符.."
                tmp = cmbAttr.MainBody & "&[参数]"
                cmbAttr.vbaText = CStr(tmp)
            Case Else
        End Select

        Return True
    End Function

    ''' <summary>
    ''' 遍历函数
    ''' </summary>
    ''' <param name="cmbFun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Fun_ForEach(ByRef cmbFun As CombineFun) As Boolean
        ' A loop needs a type option (遍历类型) and a target (目标). Either one missing sets the message
        ' and stops generation.
        Dim cmbType As CombineVar = cmbFun.GetCombineVar("遍历类型")
        Dim cmbTarget As CombineVar = cmbFun.GetCombineVar("目标")
        If cmbType Is Nothing = True Then
            m_ErrMsg = "遍历类型未选择！" : Return False
        End If
        If cmbTarget Is Nothing = True Then
            m_ErrMsg = "遍历目标未设置！" : Return False
        End If
        ' The target is checked only when its chain ends in an attribute. A bare object with no
        ' attribute passes whatever its type.
        If cmbTarget.LastAttrName <> "" And cmbTarget.LastAttrType <> GrmIType.tRange Then
            m_ErrMsg = "遍历目标只能为单元格类型！ (" & cmbTarget.LastAttrName & ")"
            Return False
        End If

        Dim forword As String = ""
        forword = cmbType.SetText
        Dim strTimeVar, strEleVar, vbaText As String
        ' With TravelID 2, the names become 当前次数2 and 当前单元格2, which the loop's action can refer
        ' to.
        strTimeVar = "当前次数" & cmbFun.TravelID
        strEleVar = "当前单元格" & cmbFun.TravelID
        ' The counter starts at 0 and is incremented at the top of each pass, so inside [动作] it
        ' holds the 1-based pass number.
        vbaText = "Dim " & strTimeVar & " As Long  ," & strEleVar & " As Range" & vbCrLf & strTimeVar & "=0" & vbCrLf
        ' An unmatched option leaves only the declarations. No [目标] or [动作] placeholder is
        ' present, so the target and the action are dropped.
        Select Case forword
            Case "每一个单元格"
                vbaText = vbaText & vbCrLf & "For Each " & strEleVar & " In [目标].Cells  " & vbCrLf & _
             vbTab & strTimeVar & "=" & strTimeVar & "+1" & vbCrLf & _
             vbTab & "[动作] " & vbCrLf & _
             "Next " & vbCrLf
            Case "每一行"
                ' Iterating .Rows or .Columns gives one Range per whole row or column of the
                ' target, held in the element variable.
                vbaText = vbaText & vbCrLf & "For Each " & strEleVar & " In [目标].Rows  " & vbCrLf & _
             vbTab & strTimeVar & "=" & strTimeVar & "+1" & vbCrLf & _
             vbTab & "[动作] " & vbCrLf & _
             "Next " & vbCrLf
            Case "每一列"
                vbaText = vbaText & vbCrLf & "For Each " & strEleVar & " In [目标].Columns  " & vbCrLf & _
             vbTab & strTimeVar & "=" & strTimeVar & "+1" & vbCrLf & _
             vbTab & "[动作] " & vbCrLf & _
             "Next " & vbCrLf
        End Select

        cmbFun.vbaText = vbaText
        Return True

    End Function

    ''' <summary>
    ''' IfElse 函数
    ''' </summary>
    ''' <param name="cmbFun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Fun_IfElse(ByRef cmbFun As CombineFun) As Boolean
        ' All three variables are required. 目标2 is needed even for one-sided tests such as 是空单元格,
        ' because its ObjectName selects the test.
        Dim cmbType As CombineVar = cmbFun.GetCombineVar("判断类型")
        Dim cmbTar1 As CombineVar = cmbFun.GetCombineVar("目标1")
        Dim cmbTar2 As CombineVar = cmbFun.GetCombineVar("目标2")
        If cmbType Is Nothing = True Then
            m_ErrMsg = "判断类型未选择！" : Return False
        End If
        If cmbTar1 Is Nothing = True Then
            m_ErrMsg = "判断目标1未设置！" : Return False
        End If
        If cmbTar2 Is Nothing = True Then
            m_ErrMsg = "判断目标2未设置！" : Return False
        End If


        Dim objecttype As String = ""
        Dim judgetype As String = ""
        judgetype = cmbType.SetText
        objecttype = cmbTar2.ObjectName
        Dim resultstr As String = ""

        ' Unknown comparison options fall back to "=".
        Dim logictype As String = "="
        Select Case judgetype
            Case "大于"
                logictype = ">"
            Case "小于"
                logictype = "<"
            Case "是"
                logictype = "="
            Case "大于等于"
                logictype = ">="
            Case "小于等于"
                logictype = "<="
            Case "不是"
                logictype = "<>"
            Case "包含文本"
                logictype = "instr"
            Case "不包含文本"
                logictype = "!instr"
        End Select

        ' For these special kinds, only the distinction between "=" and everything else matters.
        ' For example, 大于 with 是空单元格 produces the <> "" test.
        Select Case objecttype
            Case "是空单元格"
                If logictype = "=" Then
                    resultstr = "If [目标1].Value = """" Then " & vbCrLf
                Else
                    resultstr = "If [目标1].Value <> """" Then " & vbCrLf
                End If
                resultstr = resultstr & vbTab & "[成立动作]" & vbCrLf & _
                "Else" & vbCrLf & vbTab & "[不成立动作]" & vbCrLf & "End if" & vbCrLf
            Case "是合并单元格"
                If logictype = "=" Then
                    resultstr = "If [目标1].MergeCells Then " & vbCrLf
                Else
                    resultstr = "If Not [目标1].MergeCells Then " & vbCrLf
                End If
                resultstr = resultstr & vbTab & "[成立动作]" & vbCrLf & _
                "Else" & vbCrLf & vbTab & "[不成立动作]" & vbCrLf & "End if" & vbCrLf
            Case "是合并单元格的首个单元格"
                If logictype = "=" Then
                    resultstr = "If [目标1].MergeCells And [目标1].MergeArea.Cells(1, 1).Address = [目标1].Address  Then " & vbCrLf
                Else
                    ' The negated test is the first-cell test inverted by De Morgan's law: not
                    ' merged, or not the top-left cell of its merge area.
                    resultstr = "If (Not [目标1].MergeCells) Or [目标1].MergeArea.Cells(1, 1).Address <> [目标1].Address Then " & vbCrLf
                End If
                resultstr = resultstr & vbTab & "[成立动作]" & vbCrLf & _
                "Else" & vbCrLf & vbTab & "[不成立动作]" & vbCrLf & "End if" & vbCrLf
            Case "是数字"
                If logictype = "=" Then
                    ' The length check rejects blank or space-only values before IsNumeric
                    ' decides.
                    resultstr = "If len(trim([目标1])) > 0 And IsNumeric([目标1]) Then " & vbCrLf
                Else
                    resultstr = "If len(trim([目标1])) <=0 Or (Not IsNumeric([目标1])) Then " & vbCrLf
                End If
                resultstr = resultstr & vbTab & "[成立动作]" & vbCrLf & _
                "Else" & vbCrLf & vbTab & "[不成立动作]" & vbCrLf & "End if" & vbCrLf
            Case "是整数"
                ' VBA's And evaluates both sides, so Int is placed in a nested If and runs only on
                ' numeric values. The flag is reset first, so an earlier test cannot leak its
                ' result. For example, 3.5 ≠ Int(3.5) = 3, so the flag stays false.
                resultstr = "tmp_isinteger = false " & vbCrLf & "If len(trim([目标1])) > 0 And IsNumeric([目标1]) Then " & vbCrLf & _
                "If [目标1] = Int([目标1]) Then  tmp_isinteger = true " & vbCrLf & "End if" & vbCrLf

                If logictype = "=" Then
                    resultstr = resultstr & "If tmp_isinteger = true Then " & vbCrLf
                Else
                    resultstr = resultstr & "If tmp_isinteger = false Then " & vbCrLf
                End If
                resultstr = resultstr & vbTab & "[成立动作]" & vbCrLf & _
                "Else" & vbCrLf & vbTab & "[不成立动作]" & vbCrLf & "End if" & vbCrLf

            Case Else
                If logictype = "instr" Then
                    ' Instr returns the 1-based position of [目标2] in [目标1] and 0 when absent, so
                    ' Instr("abc","b") = 2 counts as containing.
                    resultstr = "If Instr([目标1],[目标2]) > 0 Then " & vbCrLf & vbTab & "[成立动作]" & vbCrLf & _
                                "Else" & vbCrLf & vbTab & "[不成立动作]" & vbCrLf & "End if" & vbCrLf
                ElseIf logictype = "!instr" Then
                    resultstr = "If Instr([目标1],[目标2]) <= 0 Then " & vbCrLf & vbTab & "[成立动作]" & vbCrLf & _
                                "Else" & vbCrLf & vbTab & "[不成立动作]" & vbCrLf & "End if" & vbCrLf
                Else
                    ' The operator is placed between the two operands, so 大于 gives If [目标1]>[目标2]
                    ' Then.
                    resultstr = "If [目标1]" & logictype & "[目标2] Then " & vbCrLf & vbTab & "[成立动作]" & vbCrLf & _
                    "Else" & vbCrLf & vbTab & "[不成立动作]" & vbCrLf & "End if" & vbCrLf

                End If
        End Select

        cmbFun.vbaText = resultstr
        Return True

    End Function

    '设置函数
    Public Shared Function Fun_Set(ByRef cmbFun As CombineFun) As Boolean
        Dim result As String = ""

        ' VBA requires Set when assigning an object, so Set is used when 目标2's chain ends in a
        ' range attribute. A missing 目标2, or one with no attribute, gets a plain assignment.
        Dim tmp As CombineVar = cmbFun.GetCombineVar("目标2")
        Dim destype As GrmIType = GrmIType.tNone
        If tmp IsNot Nothing Then destype = tmp.LastAttrType

        Select Case destype
            Case GrmIType.tRange
                result = "Set [目标1] = [目标2] " & vbCrLf
            Case Else
                result = "[目标1] = [目标2] " & vbCrLf
        End Select

        cmbFun.vbaText = result
        Return True

    End Function

    ''' <summary>
    ''' 复制函数
    ''' </summary>
    ''' <param name="cmbFun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Fun_Copy(ByRef cmbFun As CombineFun) As Boolean
        Dim result As String = ""

        ' A fixed template with no validation. [目标] is filled later by CreateByFunction, or stays
        ' literal if there is no such item.
        result = "[目标].Copy " & vbCrLf

        cmbFun.vbaText = result
        Return True
    End Function


    ''' <summary>
    ''' 剪切函数
    ''' </summary>
    ''' <param name="cmbFun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Fun_Cut(ByRef cmbFun As CombineFun) As Boolean
        Dim result As String = ""

        result = "[目标].Cut " & vbCrLf

        cmbFun.vbaText = result
        Return True
    End Function

    ''' <summary>
    ''' 粘贴函数
    ''' </summary>
    ''' <param name="cmbFun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Fun_Paste(ByRef cmbFun As CombineFun) As Boolean
        Dim cmbType As CombineVar = cmbFun.GetCombineVar("粘贴类型")
        Dim pasteType As String = ""
        ' With no option, or an unknown one, the bare PasteSpecial call is emitted with no Paste
        ' argument.
        If cmbType IsNot Nothing Then pasteType = cmbType.SetText

        Dim result As String = ""
        Select Case pasteType
            Case "全部" : result = "[目标].PasteSpecial Paste:=xlPasteAll" & vbCrLf
            Case "公式" : result = "[目标].PasteSpecial Paste:=xlPasteFormulas" & vbCrLf
            Case "数值" : result = "[目标].PasteSpecial Paste:=xlPasteValues" & vbCrLf
            Case "格式" : result = "[目标].PasteSpecial Paste:=xlPasteFormats" & vbCrLf
            Case Else : result = "[目标].PasteSpecial  " & vbCrLf
        End Select

        cmbFun.vbaText = result
        Return True
    End Function

    ''' <summary>
    ''' 插入单元格
    ''' </summary>
    ''' <param name="cmbFun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Fun_InsertRange(ByRef cmbFun As CombineFun) As Boolean
        Dim cmbType As CombineVar = cmbFun.GetCombineVar("插入类型")
        Dim insertType As String = ""
        If cmbType IsNot Nothing Then insertType = cmbType.SetText

        Dim result As String = ""
        Select Case insertType
            ' Inserts whole rows or columns above or left of the target, copying format from the
            ' row above or the column to the left.
            Case "空白行" : result = "[目标].EntireRow.Insert , CopyOrigin:=xlFormatFromLeftOrAbove" & vbCrLf
            Case "空白列" : result = "[目标].EntireColumn.Insert , CopyOrigin:=xlFormatFromLeftOrAbove" & vbCrLf
            ' Inserts the copied or cut cells at the target and shifts existing cells down.
            Case "已复制或剪切的单元格" : result = "[目标].Insert Shift:=xlDown" & vbCrLf
            Case Else : result = "[目标].Insert " & vbCrLf
        End Select

        cmbFun.vbaText = result
        Return True
    End Function

    ''' <summary>
    ''' 删除单元格
    ''' </summary>
    ''' <param name="cmbFun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Fun_DeleteRange(ByRef cmbFun As CombineFun) As Boolean
        Dim cmbType As CombineVar = cmbFun.GetCombineVar("删除类型")
        Dim deleteType As String = ""
        If cmbType IsNot Nothing Then deleteType = cmbType.SetText

        Dim result As String = ""
        Select Case deleteType
            ' The two options pick the shift direction for the cells around the deleted range.
            ' Otherwise Delete is called with no Shift argument.
            Case "右侧单元格左移" : result = "[目标].Delete Shift:=xlToLeft" & vbCrLf
            Case "下方单元格上移" : result = "[目标].Delete Shift:=xlShiftUp" & vbCrLf
            Case Else : result = "[目标].Delete " & vbCrLf
        End Select

        cmbFun.vbaText = result
        Return True
    End Function


    ''' <summary>
    ''' 合并单元格
    ''' </summary>
    ''' <param name="cmbFun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Fun_Merge(ByRef cmbFun As CombineFun) As Boolean
        Dim result As String = ""

        ' Merges every cell of the target range into one.
        result = "[目标].Merge " & vbCrLf

        cmbFun.vbaText = result
        Return True
    End Function

    ''' <summary>
    ''' 合并单元格区间
    ''' </summary>
    ''' <param name="cmbFun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Fun_MergeArea(ByRef cmbFun As CombineFun) As Boolean
        Dim result As String = ""

        ' Range(cell1, cell2) spans the rectangle between two corners.
        ' Range(Range("A1"),Range("C2")) covers A1:C2.
        result = "Range([目标1],[目标2]).Merge " & vbCrLf
        cmbFun.vbaText = result
        Return True
    End Function

    ''' <summary>
    ''' 取消合并单元格
    ''' </summary>
    ''' <param name="cmbFun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Fun_UnMerge(ByRef cmbFun As CombineFun) As Boolean
        Dim result As String = ""

        ' Splits any merged cells in the target back into single cells.
        result = "[目标].UnMerge " & vbCrLf
        cmbFun.vbaText = result
        Return True
    End Function

End Class
