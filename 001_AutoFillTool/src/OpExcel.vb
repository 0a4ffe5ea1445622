Imports Microsoft.Office.Interop

''' <summary>
''' The programs' one gateway to Excel: it finds Excel, asks the user for ranges in it and reads
''' cell values as text. Shared by AutoFillTool and Ixdeto.
''' </summary>
Public Class OpExcel
    Private Shared m_instance As OpExcel = Nothing
    Private m_xlApp As Excel.Application = Nothing

    Public Shared ReadOnly Property Instance As OpExcel
        Get
            If m_instance Is Nothing Then m_instance = New OpExcel
            Return m_instance
        End Get
    End Property

    ''' <summary>
    ''' Starts Excel unless it already answers. True when Excel answers with a workbook.
    ''' </summary>
    Public Function AttachExcel() As Boolean
        If isExcelConnected() Then Return True
        Try
            m_xlApp = CreateObject("Excel.Application")
        Catch
            m_xlApp = Nothing
        End Try
        Return isExcelConnected()
    End Function

    Public Function isExcelConnected() As Boolean
        Try
            Return m_xlApp IsNot Nothing AndAlso m_xlApp.ActiveWorkbook IsNot Nothing
        Catch
            Return False
        End Try
    End Function

    Public Function GetXlApp() As Excel.Application
        Return m_xlApp
    End Function

    ''' <summary>
    ''' Asks the user for a range through Excel's InputBox. False with a message when Excel is not
    ''' there; False with no message when the user cancels.
    ''' </summary>
    Public Function GetExcelRange(ByRef tar As Excel.Range, ByRef msg As String) As Boolean
        If Not AttachExcel() Then
            msg = "未检测到Excel程序，请打开Excel文件"
            Return False
        End If
        m_xlApp.Visible = True
        Dim ret As Object = m_xlApp.InputBox("请选择单元格区域", "选择单元格", , , , , , 8)
        If TypeOf ret IsNot Excel.Range Then Return False
        tar = ret
        Return True
    End Function

    ''' <summary>
    ''' The text shown for a range: sheet name and relative address, such as Sheet1!A1:C4.
    ''' </summary>
    Public Function GetRangeAddrStyle(ByVal r As Excel.Range) As String
        If r Is Nothing Then Return ""
        Return r.Worksheet.Name & "!" & r.Address.Replace("$", "")
    End Function

    ''' <summary>
    ''' Shows Excel with the range selected.
    ''' </summary>
    Public Sub ShowUserSelectRange(ByVal r As Excel.Range)
        If r Is Nothing Then Exit Sub
        r.Application.Visible = True
        r.Worksheet.Activate()
        r.Select()
    End Sub

    ''' <summary>
    ''' The cell's value as text, "" when empty. With bMergeSame a cell inside a merged area reads
    ''' the area's first cell.
    ''' </summary>
    Public Function ReadRangeV(ByVal cell As Excel.Range, ByVal bMergeSame As Boolean) As String
        If bMergeSame AndAlso cell.MergeCells Then cell = cell.MergeArea.Cells(1, 1)
        Dim v As Object = cell.Value
        If v Is Nothing Then Return ""
        Return v.ToString()
    End Function
End Class
