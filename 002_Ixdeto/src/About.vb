''' <summary>
''' The About box: the program's name and version.
''' </summary>
Public Class About
    Inherits Form

    Public Sub New()
        Me.Text = "关于 Ixdeto"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 110)
        Dim info As New Label
        info.Dock = DockStyle.Fill
        info.TextAlign = ContentAlignment.MiddleCenter
        ' Name and version are read from the assembly's attributes at run time; the two line
        ' breaks leave one blank line between them.
        info.Text = My.Application.Info.ProductName & vbCrLf & vbCrLf & "版本 " & My.Application.Info.Version.ToString()
        Me.Controls.Add(info)
    End Sub
End Class
