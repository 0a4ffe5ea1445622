''' <summary>
''' Function record holding its variables and looking one up by name.
''' </summary>
Public Class CombineFun
    Public FunName As String
    Public Vars As List(Of CombineVar)
    Public vbaText As String
    Public TravelID As String

    Public Function GetCombineVar(ByVal varName As String) As CombineVar
        If Vars Is Nothing Then
            Return Nothing
        End If

        For Each var As CombineVar In Vars
            ' First exact name match wins; a missing list or name yields Nothing.
            If var.VarName = varName Then
                Return var
            End If
        Next
        Return Nothing

    End Function
End Class
