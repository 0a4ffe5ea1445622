''' <summary>
''' The frame of a step, an object or an attribute: it grows with what it holds.
''' </summary>
Public Class HFlowLayoutPanel
    Inherits FlowLayoutPanel

    Public Sub New()
        Me.AutoSize = True
        Me.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.Margin = New Padding(0, 0, 1, 0)
        Me.Padding = New Padding(1)
    End Sub
End Class
