''' <summary>
''' A grammar button of the side panels: its Tag holds the grammar item's name.
''' </summary>
Public Class HLabel
    Inherits Label

    Public Sub New()
        Me.BorderStyle = BorderStyle.FixedSingle
        Me.BackColor = Color.White
        Me.TextAlign = ContentAlignment.MiddleLeft
        Me.Height = 26
        Me.Margin = New Padding(2, 3, 2, 3)
        Me.Cursor = Cursors.Hand
    End Sub
End Class
