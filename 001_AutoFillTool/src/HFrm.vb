''' <summary>
''' The pink range box: a left click picks a range in Excel, a right click shows it. The picked
''' address is drawn in the box, over its guide picture.
''' </summary>
Public Class HFrm
    Inherits FlowLayoutPanel

    Private m_bReact As Boolean = True

    Public Sub New()
        Me.BackColor = Color.Pink
        Me.Margin = New Padding(2)
    End Sub

    ''' <summary>
    ''' Turns the click reaction on or off. While off, clicks reach no handler.
    ''' </summary>
    Public Sub SetEnableReaction(ByVal en As Boolean)
        m_bReact = en
        Me.Cursor = If(en, Cursors.Hand, Cursors.Default)
    End Sub

    Public Sub ShowString(ByVal text As String)
        Me.Text = text
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        If m_bReact Then MyBase.OnMouseClick(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, Me.ClientRectangle, Color.Black,
                              TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
    End Sub
End Class
