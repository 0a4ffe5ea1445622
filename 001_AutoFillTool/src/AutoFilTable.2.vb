Public Class AutoFilTable
    ''' <summary>
    ''' Field initializers run before the constructor body, so AutoFill receives this form before
    ''' InitializeComponent has created its controls.
    ''' </summary>
    Dim m_Af As AutoFill = New AutoFill(Me)
    Dim m_step As Integer = 0

    Public Sub New()
        InitializeComponent()
        AddHandler LinkLabel1.LinkClicked, AddressOf LinkLabel1_LinkClicked
        AddHandler LinkLabel2.LinkClicked, AddressOf LinkLabel2_LinkClicked
    End Sub

    Private Sub AutoFilTable_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ComboBox1.SelectedIndex = 1
        ComboBox2.SelectedIndex = 1
        m_step = 0
        ChangeStep(m_step)
        ' The cast relies on the combo item order matching ATType values, so reordering the items
        ' changes the layout chosen.
        m_Af.GenCtls_Src(Me.FrmMain.Panel1, CType(ComboBox1.SelectedIndex, ATType))
        m_Af.GenCtls_Dst(Me.FrmMain.Panel2, CType(ComboBox2.SelectedIndex, ATType))
    End Sub

    ''' <summary>
    ''' Only steps 0, 1 and 2 are handled; any other value leaves the style panels and info labels
    ''' hidden.
    ''' </summary>
    Public Sub ChangeStep(ByVal newSp As Integer)
        Panel_dstStyle.Visible = False
        Panel_srcStyle.Visible = False
        lbl_leftInfo.Visible = False
        lbl_rightInfo.Visible = False
        ' Steps 1 and 2 hide the style panels, so the info labels move up into their place.
        lbl_leftInfo.Location = New Point(30, 40)
        lbl_rightInfo.Location = New Point(30, 40)

        ' All step panels fill the same area and BringToFront picks the visible one.
        Panel_step0.Dock = DockStyle.Fill
        Panel_step1.Dock = DockStyle.Fill
        Panel_step2.Dock = DockStyle.Fill

        FlatArea0.Enabled = True
        FlatArea1.Enabled = True
        FlatArea2.Enabled = True

        Select Case newSp
            Case 0
                FlatArea0.SetSelected(True)
                FlatArea1.SetSelected(False)
                FlatArea2.SetSelected(False)
                Panel_dstStyle.Visible = True
                Panel_srcStyle.Visible = True
                Panel_step0.BringToFront()
            Case 1
                FlatArea0.SetSelected(False)
                FlatArea1.SetSelected(True)
                FlatArea2.SetSelected(False)
                lbl_leftInfo.Visible = True
                lbl_rightInfo.Visible = True
                Panel_step1.BringToFront()
                FlatArea1.Enabled = True
            Case 2
                FlatArea0.SetSelected(False)
                FlatArea1.SetSelected(False)
                FlatArea2.SetSelected(True)
                lbl_leftInfo.Visible = True
                lbl_rightInfo.Visible = True
                Panel_step2.BringToFront()
                FlatArea1.Enabled = True
                FlatArea2.Enabled = True
        End Select
    End Sub

    Private Sub FlatArea0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlatArea0.Click
        ' Going back from step 1 or 2 discards the field links, but only after the user confirms.
        If m_step = 1 Or m_step = 2 Then
            If MsgBox("是否放弃已关联的字段？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            m_Af.SetFrmCtlEvents(True)
            m_Af.ClearData_HLCtls()
        End If

        m_step = 0
        ChangeStep(m_step)
    End Sub

    Private Sub FlatArea1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlatArea1.Click
        ' Only the move from step 0 validates and rebuilds the link controls; coming back from
        ' step 2 keeps the existing links.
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
    End Sub

    Private Sub FlatArea2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlatArea2.Click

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
        m_Af.GenCtls_Src(Me.FrmMain.Panel1, CType(ComboBox1.SelectedIndex, ATType))
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        m_Af.GenCtls_Dst(Me.FrmMain.Panel2, CType(ComboBox2.SelectedIndex, ATType))
    End Sub



    Private Sub Btn_Fill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fill.Click
        m_Af.SetMergeSameFlg(cb_mergeSame.Checked)
        ' Because of Trim, a separator made only of spaces is passed as an empty string.
        m_Af.SetValueSep(tb_sep.Text.Trim())
        m_Af.DoFill()
        MsgBox("已完成！ 请打开Excel表格查看填写结果。")
    End Sub

    Private Sub cb_autoRelateAct_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_autoRelateAct.CheckedChanged
        MsgBox("本功能未开放。")
    End Sub
End Class
