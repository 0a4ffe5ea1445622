''' <summary>
''' The small delete button of a step or an attribute.
''' </summary>
Public Class HMiniButton
    Inherits Label

    Public m_ID As String = ""
    ''' <summary>"Function" or "Attr".</summary>
    Public m_Type As String = ""

    Public Sub New()
        Me.Size = New Size(16, 16)
        Me.TextAlign = ContentAlignment.MiddleCenter
        Me.BorderStyle = BorderStyle.FixedSingle
        Me.BackColor = Color.MistyRose
        Me.ForeColor = Color.Firebrick
        Me.Cursor = Cursors.Hand
        Me.Margin = New Padding(2, 3, 2, 0)
    End Sub
End Class
