''' <summary>
''' Ixdeto's editor started behind its expiry check: Form1's parts, with the code that follows the
''' check in Form1_Load run in its order, shown in a window of their own.
''' </summary>
Public Class Editor
    Implements IDisposable

    Public ReadOnly Form As New Form1
    Public ReadOnly Host As New Form With {.Width = 1200, .Height = 800}

    Public Sub New(Optional ByVal lotPath As String = Nothing)
        Form.ListView1.Columns.Add("提示", 1420)
        ' — the expiry check of Form1_Load stands here —
        Dim GrammarXml As String = System.AppDomain.CurrentDomain.BaseDirectory & "\\Microsoft.NetFrame.DataFormat3.dll"
        Form.m_LotDoc = New LotDoc(Form)
        Form.m_LotDoc.SetGrammarXmlPath(GrammarXml)
        Form.m_LotDoc.LoadGrammar()
        Form.ShowLableCtls()
        If OpExcel.Instance.AttachExcel() Then
            Form.Stat_Excel.Text = "已连接至Excel."
        Else
            Form.Stat_Excel.Text = "未检测到Excel程序，请打开Excel文件"
        End If
        If lotPath IsNot Nothing Then
            Form.m_LotDoc.SetLotXmlPath(lotPath)
            Form.ReloadLotXml("")
        End If
        Form.RefreshMenuBtns()
        Host.Controls.AddRange(Form.Controls.Cast(Of Control).ToArray())
        Host.Show()
        Host.Activate()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Dispose()
        Form.Dispose()
    End Sub

    ''' <summary>The grammar buttons shown in a side panel.</summary>
    Public Function Buttons(ByVal panel As Control) As List(Of String)
        Return panel.Controls.OfType(Of HLabel).Select(Function(l) l.Text).ToList()
    End Function

    Public Function Button(ByVal title As String) As HLabel
        Return Descendants(Host).OfType(Of HLabel).First(Function(l) l.Text = title)
    End Function

    ''' <summary>The text blocks of the script, in the order they stand.</summary>
    Public Function Texts() As List(Of HText)
        Return Descendants(Form.main).OfType(Of HText).ToList()
    End Function

    ''' <summary>Clicks a text block: it takes the focus, then the click reaches the editor.</summary>
    Public Sub ClickText(ByVal t As HText)
        t.Focus()
        Form.HText_MouseClick(t, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
    End Sub

    Public Sub ClickButton(ByVal title As String)
        Form.GrmBtn_MouseClick(Button(title), New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
    End Sub

    ''' <summary>The add-slot of a parameter or of the script's end.</summary>
    Public Function Slot(ByVal type As String, Optional ByVal index As Integer = 0) As HText
        Return Texts().Where(Function(t) t.m_Action = HText_Action.Add AndAlso t.m_Type = type).ElementAt(index)
    End Function

    Public Function Problems() As List(Of String)
        Return Form.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList()
    End Function
End Class
