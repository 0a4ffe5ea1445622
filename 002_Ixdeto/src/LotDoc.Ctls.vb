''' <summary>
''' The controls of a script: each step, object and attribute gets an HFlowLayoutPanel frame that
''' holds its texts, choices, nested frames, add-slots and delete button, wired to Form1.
''' </summary>
Partial Public Class LotDoc

    ''' <summary>
    ''' 构造一个函数（步骤）的控件。嵌套的步骤放入其参数的容器中，与该参数的添加框相邻。
    ''' </summary>
    Public Function CreateByFunction(ByVal shFun As ShowFunction)
        Dim frm As New HFlowLayoutPanel()
        frm.BackColor = Color.White
        ' Set before the loop because CreateByVarList places its frames in
        ' parentItem.parent.ctlFrm, so an item whose parent is this step needs the frame
        ' registered first.
        shFun.ctlFrm = frm

        For Each oItem As ShowFunctionItem In shFun.itemList
            If oItem.m_ItemClass = shItemClass.Info Then
                Dim txt As New HText()
                InitHText(txt, shFun.m_ID, True, "Function", HText_Action.None, oItem.InfoText)
                txt.AutoWidth()
                txt.BackColor = Color.White
                oItem.ctl = txt
                frm.Controls.Add(txt)
            ElseIf oItem.m_VarType = GrmIType.tSet Then
                Dim cmb As New HCombo()
                cmb.m_ID = oItem.m_VarID
                cmb.AddList(oItem.setList)
                ' The item is selected before the handler is attached, so building the combo
                ' raises no HCombo_SelectedIndexChanged on the form; a SetText that is not among
                ' the choices leaves nothing selected.
                cmb.SelectedItem = oItem.SetText
                AddHandler cmb.SelectedIndexChanged, AddressOf m_Form.HCombo_SelectedIndexChanged
                oItem.ctl = cmb
                frm.Controls.Add(cmb)
            ElseIf oItem.m_VarType = GrmIType.tFunction Then
                ' The nested steps stand one under another, indented, above the add-slot for a new step.
                Dim box As New HFlowLayoutPanel()
                box.FlowDirection = FlowDirection.TopDown
                box.WrapContents = False
                box.Margin = New Padding(0, 2, 0, 2)
                box.Padding = New Padding(20, 0, 0, 0)
                ' Breaking after the last control already in frm, and again after box, gives the
                ' box a line of its own, so the texts before and after this parameter stay on
                ' other lines.
                If frm.Controls.Count > 0 Then frm.SetFlowBreak(frm.Controls(frm.Controls.Count - 1), True)
                frm.Controls.Add(box)
                frm.SetFlowBreak(box, True)

                Dim addTxt As New HText()
                InitHText(addTxt, oItem.m_VarID, False, "Function", HText_Action.Add, "")
                addTxt.Width = 60
                addTxt.SetAddDiv()
                addTxt.BackColor = Color.Yellow
                addTxt.BorderStyle = BorderStyle.FixedSingle
                addTxt.Visible = False
                box.Controls.Add(addTxt)
                ' This is set before the children are built because each child whose parent is
                ' this item finds box through this slot's Parent at the end of CreateByFunction.
                oItem.ctl = addTxt

                If oItem.funList IsNot Nothing Then
                    For Each child As ShowFunction In oItem.funList
                        CreateByFunction(child)
                    Next
                End If
                ' The children were appended after the slot, so moving it to the last index puts
                ' it below them: [slot, A, B] becomes [A, B, slot]. With no children it stays
                ' alone at index 0.
                box.Controls.SetChildIndex(addTxt, box.Controls.Count - 1)
            Else
                ' Any other type becomes object and attribute frames, which CreateByVarList places
                ' in oItem.parent.ctlFrm rather than in a nested box.
                CreateByVarList(oItem.varList, oItem)
            End If
        Next

        Dim b As New HMiniButton
        InitHMiniBtn(b, shFun.m_ID, "Function", "x", True)
        frm.Controls.Add(b)
        b.Visible = False

        ' A nested step goes into the container of its parameter's add-slot.
        If shFun.parent IsNot Nothing AndAlso shFun.parent.ctl IsNot Nothing Then
            ' Without a parent slot, frm is not attached to any container here.
            CType(shFun.parent.ctl, Control).Parent.Controls.Add(frm)
        End If
    End Function

    ''' <summary>
    ''' 构造对象控件：对象的值可在获得焦点后编辑，或由语法按钮替换。
    ''' </summary>
    Public Function CreateByObject(ByVal parentCtl As Object, ByVal shObj As ShowObjectAttr)
        shObj.ctlFrm = parentCtl
        ' The given container becomes the object's frame and is emptied first, so building the
        ' same object again replaces its text box instead of adding a second one.
        shObj.ctlFrm.Controls.Clear()

        Dim txt As New HText()
        InitHText(txt, shObj.m_ID, False, "Object", HText_Action.Replace, shObj.ObjectValue)
        InitHText_Grm(txt, shObj.parent)
        txt.BackColor = Color.LightBlue
        ' The box is at least 40 pixels wide, so an empty value still leaves something to click.
        txt.AutoWidth2(40)
        m_Form.ToolTip1.SetToolTip(txt, shObj.m_Name & " - " & Grammar.GrmITypeToUserTip(shObj.m_DataType) & "类型")
        shObj.ctlFrm.Controls.Add(txt)
    End Function

    ''' <summary>
    ''' 构造一个参数的值：每个对象或属性一个框，其后是添加属性的框；没有值时是添加对象的框。
    ''' </summary>
    ''' <param name="parentItem">ShowFunctionItem 或 ShowObjectAttrItem</param>
    Public Function CreateByVarList(ByVal varList As List(Of ShowObjectAttr), ByVal parentItem As Object)
        If varList Is Nothing OrElse varList.Count = 0 Then
            Dim txt As New HText()
            ' parentItem is typed Object, so m_VarID, m_Name, ctl and parent are bound late at run
            ' time, and an argument lacking any of them throws here.
            InitHText(txt, parentItem.m_VarID, False, "Object", HText_Action.Add, "")
            InitHText_Grm(txt, parentItem)
            txt.Width = 40
            txt.SetAddDiv()
            txt.BackColor = Color.Yellow
            txt.BorderStyle = BorderStyle.FixedSingle
            m_Form.ToolTip1.SetToolTip(txt, parentItem.m_Name)
            Dim flow As New HFlowLayoutPanel
            flow.Controls.Add(txt)
            parentItem.ctl = txt
            parentItem.parent.ctlFrm.Controls.Add(flow)
            ' The early return skips Create_AttrAdd, so an empty parameter offers only the object
            ' slot.
            Return 0
        End If

        For Each shObj As ShowObjectAttr In varList
            ' Each value gets its own frame, attached before it is filled. A value whose
            ' ObjectOrAttr is neither "Object" nor "Attr" leaves its frame empty.
            Dim flow As New HFlowLayoutPanel()
            parentItem.parent.ctlFrm.Controls.Add(flow)
            If shObj.ObjectOrAttr = "Object" Then CreateByObject(flow, shObj)
            If shObj.ObjectOrAttr = "Attr" Then CreateByAttr(flow, shObj)
        Next
        Create_AttrAdd(varList, parentItem)
    End Function

    ''' <summary>
    ''' 设置文本控件的ID、类别和动作，并连接到窗体的事件。
    ''' </summary>
    Public Function InitHText(ByRef txt As HText, ByVal id As String, ByVal isInfo As Boolean, ByVal type As String, ByVal action As HText_Action, ByVal text As String)
        txt.m_ID = id
        txt.m_IsInfo = isInfo
        txt.m_Type = type
        txt.m_Action = action
        txt.Text = text
        ' Each call attaches the four handlers again, so a box initialised twice raises every form
        ' handler twice per event.
        AddHandler txt.MouseClick, AddressOf m_Form.HText_MouseClick
        AddHandler txt.TextChanged, AddressOf m_Form.HText_TextChanged
        AddHandler txt.Enter, AddressOf m_Form.HText_Enter
        AddHandler txt.Leave, AddressOf m_Form.HText_Leave
    End Function

    ''' <summary>
    ''' 设置删除按钮的ID和类别；bEvent 时连接到窗体的点击事件。
    ''' </summary>
    Public Function InitHMiniBtn(ByRef btn As HMiniButton, ByVal id As String, ByVal type As String, ByVal text As String, ByVal bEvent As Boolean)
        btn.m_ID = id
        btn.m_Type = type
        btn.Text = text
        ' With bEvent False the button shows its text but no handler receives its clicks;
        ' CreateByFunction passes True.
        If bEvent Then AddHandler btn.MouseClick, AddressOf m_Form.HMiniBtn_MouseClick
    End Function
End Class
