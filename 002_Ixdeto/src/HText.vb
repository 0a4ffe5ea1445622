''' <summary>
''' A text block of a step: info text, an object's value, or a yellow add-slot. It remembers which
''' item of the script it stands for (m_ID) and what the grammar allows there.
''' </summary>
Public Class HText
    Inherits TextBox

    Public m_ID As String = ""
    Public m_IsInfo As Boolean = False
    ''' <summary>"Function", "Object" or "Attr".</summary>
    Public m_Type As String = ""
    Public m_Action As HText_Action = HText_Action.None
    Public m_VarGrm As GrmVar = Nothing
    Public m_GrmItem As GrmItem = Nothing
    ''' <summary>For an attribute add-slot: the type of the value the attribute applies to.</summary>
    Public m_AttrMainBodyType As String = ""
    Public m_bOnlyNumberInput As Boolean = False

    Public Sub New()
        Me.BorderStyle = BorderStyle.None
        Me.ReadOnly = True
        Me.Margin = New Padding(0, 3, 1, 0)
    End Sub

    ''' <summary>Fits the width to the text.</summary>
    Public Sub AutoWidth()
        Me.Width = TextRenderer.MeasureText(Me.Text, Me.Font).Width + 6
    End Sub

    ''' <summary>Fits the width to the text, but no narrower than min.</summary>
    Public Sub AutoWidth2(ByVal min As Integer)
        AutoWidth()
        If Me.Width < min Then Me.Width = min
    End Sub

    ''' <summary>Makes the box an add-slot: a "+" to click, not to type in.</summary>
    Public Sub SetAddDiv()
        Me.ReadOnly = True
        Me.Text = "+"
        Me.TextAlign = HorizontalAlignment.Center
        Me.Cursor = Cursors.Hand
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If m_bOnlyNumberInput AndAlso Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then e.Handled = True
        MyBase.OnKeyPress(e)
    End Sub
End Class
