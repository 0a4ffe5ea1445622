''' <summary>
''' A flat area of the sidebar: a step of the wizard, or the exit. The selected step is drawn white.
''' </summary>
Public Class FlatArea
    Inherits Label

    Private m_normalColor As Color = Color.LightBlue
    Private m_bSelected As Boolean = False

    ''' <summary>
    ''' When set, the area lightens while the mouse is over it.
    ''' </summary>
    Public Property EnableHover As Boolean = False

    Public Sub New()
        Me.Cursor = Cursors.Hand
    End Sub

    Public Sub SetSelected(ByVal b As Boolean)
        m_bSelected = b
        Me.BackColor = If(b, Color.White, m_normalColor)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        If EnableHover And Not m_bSelected Then Me.BackColor = Color.AliceBlue
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        If EnableHover Then Me.BackColor = If(m_bSelected, Color.White, m_normalColor)
    End Sub
End Class
