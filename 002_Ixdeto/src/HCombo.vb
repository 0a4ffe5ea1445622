''' <summary>
''' The choice of a set-parameter of a step.
''' </summary>
Public Class HCombo
    Inherits ComboBox

    Public m_ID As String = ""

    Public Sub New()
        Me.DropDownStyle = ComboBoxStyle.DropDownList
        Me.Margin = New Padding(1, 0, 1, 0)
    End Sub

    ''' <summary>Replaces the choices, and fits the width to the longest.</summary>
    Public Sub AddList(ByVal list As List(Of String))
        Me.Items.Clear()
        Dim w As Integer = 40
        For Each s As String In list
            Me.Items.Add(s)
            w = Math.Max(w, TextRenderer.MeasureText(s, Me.Font).Width + 24)
        Next
        Me.Width = w
    End Sub
End Class
