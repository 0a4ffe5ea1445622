''' <summary>
''' Plain record pairing an attribute name with body and VBA text.
''' </summary>
Public Class CombineAttr
    Public AttrName As String
    Public MainBody As String
    Public vbaText As String
End Class
