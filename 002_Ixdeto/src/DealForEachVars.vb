''' <summary>
''' Builds and parses loop-variable names formed from one of two fixed prefixes plus an order
''' number.
''' </summary>
Public Class DealForEachVars

    Public Shared Function GetOrderNum(ByVal fullName As String) As String
        Dim numStr As String = fullName

        ' Removes both prefixes and any parentheses wherever they occur, so a prefix followed by
        ' "(3)" yields "3", with spaces kept.
        numStr = numStr.Replace("当前单元格", "")
        numStr = numStr.Replace("当前次数", "")
        numStr = numStr.Replace("(", "")
        numStr = numStr.Replace(")", "")

        Return numStr

    End Function

    Public Shared Function GenRangeName(ByVal orderNum As String) As String

        Return "当前单元格" & orderNum

    End Function

    Public Shared Function GenCountName(ByVal orderNum As String) As String

        Return "当前次数" & orderNum

    End Function


    Public Shared Function ConverToVBACode(ByVal fullName As String) As String

        Dim varName As String = ""
        Dim orderNum As String = GetOrderNum(fullName)
        If fullName.IndexOf("当前单元格") >= 0 Then
            varName = "当前单元格" & orderNum.Trim
        End If

        ' When both prefixes occur, this later check wins; with neither, an empty string is
        ' returned.
        If fullName.IndexOf("当前次数") >= 0 Then
            varName = "当前次数" & orderNum.Trim
        End If

        Return varName

    End Function
End Class
