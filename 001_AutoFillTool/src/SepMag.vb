''' <summary>
''' Holds three groups of Excel ranges, A, B and C, with one type each for A and B and one type per
''' C range in C_rngsType. Clear empties all four lists and sets both single types back to Area.
''' </summary>
Public Class SepMag
    Public A_rngs As New System.Collections.Generic.List(Of Microsoft.Office.Interop.Excel.Range)
    Public B_rngs As New System.Collections.Generic.List(Of Microsoft.Office.Interop.Excel.Range)
    Public C_rngs As New System.Collections.Generic.List(Of Microsoft.Office.Interop.Excel.Range)
    Public A_Type As RngType = RngType.Area
    Public B_Type As RngType = RngType.Area
    Public C_rngsType As New System.Collections.Generic.List(Of RngType)

    Public Enum SearchDirection
        LeftRight
        TopBottom
        None
    End Enum
    Public Function Clear()
        A_rngs.Clear()
        B_rngs.Clear()
        C_rngs.Clear()
        C_rngsType.Clear()
        A_Type = RngType.Area
        B_Type = RngType.Area
    End Function
End Class


''' <summary>
''' Pairs a string key with an integer row and column.
''' </summary>
Public Class PTItem
    Public key As String
    Public r As Integer
    Public c As Integer
End Class
