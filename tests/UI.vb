Imports System.Reflection

''' <summary>
''' What a user does with the mouse and in dialogs, for the tests: raising a control's events as a
''' click would, answering the next modal dialog, and opening a fresh book in the Excel stand-in.
''' </summary>
Public Module UI
    ''' <summary>The texts of the dialogs answered so far, newest last.</summary>
    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly m_answers As New Queue(Of Tuple(Of String, String))
    Private m_timer As Timer

    ''' <summary>
    ''' Queues an answer for the next modal dialog: text typed into its input box (Nothing for none)
    ''' and the caption of the button to press.
    ''' </summary>
    Public Sub Answer(ByVal text As String, ByVal button As String)
        m_answers.Enqueue(Tuple.Create(text, button))
        If m_timer Is Nothing Then
            m_timer = New Timer With {.Interval = 50}
            AddHandler m_timer.Tick, AddressOf OnTick
        End If
        m_timer.Start()
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs)
        If m_answers.Count = 0 Then m_timer.Stop() : Return
        Dim dlg As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal)
        If dlg Is Nothing Then Return
        Dim a = m_answers.Dequeue()
        Dim all = Descendants(dlg).ToList()
        ' Labels hold the text of most dialogs; Mono's message box keeps its text in a field of its own.
        Dim fields = dlg.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(dlg)))
        Seen.Add(String.Join(" ", all.OfType(Of Label).Select(Function(l) l.Text).Concat(fields)) & dlg.Text)
        If a.Item1 IsNot Nothing Then
            Dim box As Control = all.FirstOrDefault(Function(c) TypeOf c Is TextBox OrElse (TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList))
            box.Text = a.Item1
        End If
        Dim btn As Button = all.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = a.Item2)
        btn.PerformClick()
    End Sub

    Public Iterator Function Descendants(ByVal c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each d In Descendants(child)
                Yield d
            Next
        Next
    End Function

    ''' <summary>Raises a protected On... method of a control, as the user's action would.</summary>
    Public Sub Raise(ByVal c As Object, ByVal method As String, ByVal e As EventArgs)
        c.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    Public Sub LeftClick(ByVal c As Control)
        Raise(c, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
    End Sub

    Public Sub RightClick(ByVal c As Control)
        Raise(c, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0))
    End Sub

    ''' <summary>
    ''' Writes the CSV as the stand-in's book and lets OpExcel start Excel afresh on it.
    ''' </summary>
    Public Function NewBook(ByVal csv As String, Optional ByVal name As String = "book") As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "stub_" & Guid.NewGuid().ToString("N"), name & ".csv")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        IO.File.WriteAllText(path, csv)
        Environment.SetEnvironmentVariable("EXCEL_STUB_BOOK", path)
        GetType(OpExcel).GetField("m_xlApp", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(OpExcel.Instance, Nothing)
        Return path
    End Function
End Module
