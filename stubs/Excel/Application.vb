' Stand-in for Excel (not Excel itself): the Application object of a host program these machines lack.
' It keeps one workbook in memory. When the setting EXCEL_STUB_BOOK names a UTF-8 CSV file, that file
' is opened as the active workbook and every changed cell is written back to it at once.
' It executes no VBA: Run only records the macro it is handed.
Imports System.Runtime.InteropServices

<ProgId("Excel.Application")>
Public Class Application
    Public Property Visible As Boolean
    Public Property DisplayAlerts As Boolean = True
    Public ReadOnly Property ActiveWorkbook As Workbook
    Public Property Selection As Range
    ''' <summary>The macros handed to Run, in order.</summary>
    Public ReadOnly Property RanMacros As New List(Of String)

    Public Sub New()
        ActiveWorkbook = New Workbook(Me, Environment.GetEnvironmentVariable("EXCEL_STUB_BOOK"))
    End Sub

    ''' <summary>The rectangle spanning two cells of one sheet.</summary>
    Public Function Range(ByVal Cell1 As Range, ByVal Cell2 As Range) As Range
        Return New Range(Cell1.Worksheet, Math.Min(Cell1.Row, Cell2.Row), Math.Min(Cell1.Column, Cell2.Column),
                         Math.Max(Cell1.LastRow, Cell2.LastRow), Math.Max(Cell1.LastColumn, Cell2.LastColumn))
    End Function

    ''' <summary>
    ''' With Type 8 the user types a cell address (A1:C4 or Sheet!A1:C4) and gets that Range back;
    ''' cancel, blank or text that is no address give False, as in Excel. Other types return the text.
    ''' </summary>
    Public Function InputBox(ByVal Prompt As String, Optional ByVal Title As Object = Nothing, Optional ByVal [Default] As Object = Nothing,
                             Optional ByVal Left As Object = Nothing, Optional ByVal Top As Object = Nothing, Optional ByVal HelpFile As Object = Nothing,
                             Optional ByVal HelpContextID As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
        Dim text As String = Microsoft.VisualBasic.Interaction.InputBox(Prompt, If(Title, "Excel").ToString(), If([Default], "").ToString())
        If Type Is Nothing OrElse CInt(Type) <> 8 Then Return text
        Dim sheet As Worksheet = ActiveWorkbook.ActiveSheet
        Dim bang As Integer = text.LastIndexOf("!"c)
        If bang >= 0 Then
            sheet = ActiveWorkbook.Worksheets.Find(text.Substring(0, bang).Trim("'"c, " "c))
            text = text.Substring(bang + 1)
        End If
        If sheet Is Nothing Then Return False
        Dim r As Range = sheet.Range(text)
        If r Is Nothing Then Return False
        Return r
    End Function

    Public Function Run(ByVal Macro As Object) As Object
        RanMacros.Add(Macro.ToString())
        Return Nothing
    End Function
End Class
