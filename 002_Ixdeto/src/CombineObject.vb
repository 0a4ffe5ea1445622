''' <summary>
''' Plain record pairing an object name and value with VBA text.
''' </summary>
Public Class CombineObject
    Public ObjName As String
    Public ObjValue As String
    Public vbaText As String
End Class
