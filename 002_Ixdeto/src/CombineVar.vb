''' <summary>
''' Variable record tracking its type, set text, object and last attribute types.
''' </summary>
Public Class CombineVar
    Public VarName As String
    Public ThisType As String
    Public SetText As String
    Public ObjectName As String
    Public ObjectType As GrmIType
    Public LastAttrName As String
    Public LastAttrType As GrmIType
End Class
