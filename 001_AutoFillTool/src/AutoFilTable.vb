''' <summary>
''' A three-step wizard form that drives one AutoFill helper, created with this form as its owner.
''' In step 0 the two combo boxes lay out the source and destination grids. Moving forward from step
''' 0 requires CheckStep0 to pass, then switches the grid control events off and calls GenHLCtls.
''' Going back to step 0 does the reverse, after the user agrees to discard the relations. Every
''' navigation path sets m_step before calling ChangeStep, and the fill button hands the merge flag
''' and separator to the helper just before DoFill.
''' </summary>
Public Class AutoFilTable

    ''' <summary>
    ''' Every handler uses this one helper instance, so any state it keeps carries across step
    ''' changes for the life of the form.
    ''' </summary>
    Dim m_Af As AutoFill = New AutoFill(Me)

    ''' <summary>
    ''' Current wizard step; ChangeStep only handles 0, 1 and 2.
    ''' </summary>
    Dim m_step As Integer = 0

    Private Sub AutoFilTable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The ATType.Col value is used directly as a list index, so the item order must match the
        ' enum. If this changes the index, the SelectedIndexChanged handlers already build the
        ' grids once before the explicit calls below.
        Me.ComboBox1.SelectedIndex = ATType.Col
        Me.ComboBox2.SelectedIndex = ATType.Col

        Me.m_step = 0
        ChangeStep(m_step)

        '生成空白的格子控件
        Me.m_Af.GenCtls_Src(Me.FrmMain.Panel1, Me.ComboBox1.SelectedIndex)
        Me.m_Af.GenCtls_Dst(Me.FrmMain.Panel2, Me.ComboBox2.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Resets everything first: it hides both style panels and info labels, docks all three step
    ''' panels to fill and disables both next buttons. Because the panels overlap, only the one
    ''' brought to front is visible. A value outside 0 to 2 leaves the form in that reset state.
    ''' </summary>
    Public Sub ChangeStep(ByVal newSp As Integer)
        Me.Panel_dstStyle.Visible = False
        Me.Panel_srcStyle.Visible = False
        Me.lbl_leftInfo.Visible = False
        Me.lbl_rightInfo.Visible = False
        Me.lbl_leftInfo.Location = New Point(30, 40)
        Me.lbl_rightInfo.Location = New Point(30, 40)
        Me.Panel_step0.Dock = DockStyle.Fill
        Me.Panel_step1.Dock = DockStyle.Fill
        Me.Panel_step2.Dock = DockStyle.Fill
        Me.FlatArea0.Enabled = True
        FlatArea1.Enabled = True
        FlatArea2.Enabled = True
        Me.btns1_next.Enabled = False
        Me.btns2_next.Enabled = False


        Select Case newSp
            Case 0
                FlatArea0.SetSelected(True)
                FlatArea1.SetSelected(False)
                FlatArea2.SetSelected(False)
                Me.Panel_dstStyle.Visible = True
                Me.Panel_srcStyle.Visible = True
                Me.Panel_step0.BringToFront()
                Me.FlatArea0.Text = "当前:选择区域" & vbCrLf & vbCrLf & "步骤1/3"
            Case 1
                FlatArea0.SetSelected(False)
                FlatArea1.SetSelected(True)
                FlatArea2.SetSelected(False)
                Me.lbl_leftInfo.Visible = True
                Me.lbl_rightInfo.Visible = True
                Me.Panel_step1.BringToFront()
                Me.FlatArea0.Text = "当前:选择区域" & vbCrLf & vbCrLf & "步骤2/3"
            Case 2
                FlatArea0.SetSelected(False)
                FlatArea1.SetSelected(False)
                FlatArea2.SetSelected(True)
                Me.lbl_leftInfo.Visible = True
                Me.lbl_rightInfo.Visible = True
                Me.Panel_step2.BringToFront()
                Me.FlatArea0.Text = "当前:选择区域" & vbCrLf & vbCrLf & "步骤3/3"
        End Select
    End Sub

    Private Sub btns1_next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btns1_next.Click
        ' Validation and GenHLCtls run only when leaving step 0. Coming back from step 2 keeps the
        ' relations already made.
        If m_step = 0 Then
            Dim warMsg As String = ""
            If Me.m_Af.CheckStep0(warMsg) = False Then
                MsgBox(warMsg)
                Exit Sub
            End If

            ' Events go off only after validation passes, so a failed check leaves step 0 fully
            ' editable.
            Me.m_Af.SetFrmCtlEvents(False)
            Me.m_Af.GenHLCtls()
        End If

        Me.m_step = 1

        ChangeStep(m_step)
    End Sub

    Private Sub btns2_prev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btns2_prev.Click

        ' Leaving step 1 undoes what entering it did: events are switched back on and the relation
        ' data is cleared.
        If MsgBox("是否放弃已关联的字段？", vbYesNo) = vbNo Then
            Exit Sub
        End If
        Me.m_Af.SetFrmCtlEvents(True)
        Me.m_Af.ClearData_HLCtls()

        Me.m_step = 0
        ChangeStep(m_step)

        ' This must come after ChangeStep, which always disables the next buttons.
        Me.btns1_next.Enabled = True
    End Sub

    Private Sub btns2_next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btns2_next.Click
        Me.m_step = 2


        ChangeStep(m_step)
    End Sub

    Private Sub btns3_prev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btns3_prev.Click
        Me.m_step = 1
        ChangeStep(m_step)

        ' ChangeStep disables this button, so it is re-enabled after returning to step 1.
        Me.btns2_next.Enabled = True
    End Sub

    Private Sub FlatArea0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlatArea0.Click
        ' Confirmation is asked only when relations may exist. Clicking from step 0 just refreshes
        ' the view and reruns CheckSettingOK.
        If m_step = 1 Or m_step = 2 Then
            If MsgBox("是否放弃已关联的字段？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            m_Af.SetFrmCtlEvents(True)
            m_Af.ClearData_HLCtls()
        End If

        m_step = 0
        ChangeStep(m_step)
        m_Af.CheckSettingOK()
    End Sub

    Private Sub FlatArea1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlatArea1.Click
        ' Mirrors btns1_next, then also runs CheckRelateOK after the step 1 view is shown.
        If m_step = 0 Then
            Dim msg As String = ""
            If Not m_Af.CheckStep0(msg) Then
                MsgBox(msg)
                Exit Sub
            End If
            m_Af.SetFrmCtlEvents(False)
            m_Af.GenHLCtls()
        End If

        m_step = 1
        ChangeStep(m_step)
        m_Af.CheckRelateOK()
    End Sub

    Private Sub FlatArea2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlatArea2.Click

        ' Step 2 can only be reached once step 1 has been entered. From step 1 no further check is
        ' made.
        If m_step = 0 Then
            MsgBox("请先进入步骤二！")
            Exit Sub
        End If
        m_step = 2
        ChangeStep(m_step)

    End Sub

    Private Sub FlatArea3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlatArea3.Click
        Me.Close()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Rebuilds the source grid on each layout change, whatever the current step.
        Me.m_Af.GenCtls_Src(Me.FrmMain.Panel1, Me.ComboBox1.SelectedIndex)
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Me.m_Af.GenCtls_Dst(Me.FrmMain.Panel2, Me.ComboBox2.SelectedIndex)
    End Sub

    Private Sub Btn_Fill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fill.Click
        ' Settings are pushed immediately before DoFill so it uses the current checkbox and text.
        ' The separator is trimmed, so a separator of only spaces becomes empty.
        Me.m_Af.SetMergeSameFlg(Me.cb_mergeSame.Checked)
        Me.m_Af.SetValueSep(Me.tb_sep.Text.Trim())
        Me.m_Af.DoFill()
        MsgBox("已完成！ 请返回Excel表格，并查看填写结果。")
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Any error from starting the file, such as a missing file, is skipped without a message.
        On Error Resume Next

        Dim path As String = AppDomain.CurrentDomain.BaseDirectory + "\\演示动画2.gif"
        System.Diagnostics.Process.Start(path)
    End Sub

    Private Sub cb_autoRelateAct_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_autoRelateAct.CheckedChanged
        MsgBox("本功能未开放。")
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        On Error Resume Next

        Dim path As String = AppDomain.CurrentDomain.BaseDirectory + "\\演示动画1.gif"
        System.Diagnostics.Process.Start(path)
    End Sub

End Class
