''' <summary>
''' The green field label: one header row or column of a range. A left-button drag carries the
''' label itself; dropping it on a label of the other side links the two fields.
''' </summary>
Public Class HLabel
    Inherits Label

    Private Shared ReadOnly m_defColor As Color = Color.LightGreen

    Public m_range As Microsoft.Office.Interop.Excel.Range = Nothing
    Public m_rngType As RngType = RngType.Area

    Public Sub New()
        Me.BackColor = m_defColor
        Me.BorderStyle = BorderStyle.FixedSingle
        Me.TextAlign = ContentAlignment.MiddleCenter
        Me.AllowDrop = True
    End Sub

    Public Sub SetText(ByVal text As String)
        Me.Text = text
    End Sub

    Public Sub SetNewBkColor(ByVal c As Color)
        Me.BackColor = c
    End Sub

    Public Sub ResetBkColor()
        Me.BackColor = m_defColor
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then Me.DoDragDrop(Me, DragDropEffects.Link)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        If e.Data.GetDataPresent(GetType(HLabel)) Then e.Effect = DragDropEffects.Link
    End Sub
End Class
