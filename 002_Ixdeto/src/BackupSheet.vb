Imports Microsoft.Office.Interop

''' <summary>
''' Keeps a hidden copy of the active sheet before each run, so that the run can be undone.
''' </summary>
Public Class BackupSheet
    Private Const BakPrefix As String = "IxdetoBak"
    Private Shared m_Src As Excel.Worksheet = Nothing
    Private Shared m_Bak As Excel.Worksheet = Nothing
    Private Shared m_AllBaks As New List(Of Excel.Worksheet)
    Private Shared m_nStored As Integer = 0

    ''' <summary>
    ''' Copies the active sheet of the workbook to a hidden sheet at its end.
    ''' </summary>
    Public Shared Function do_store(ByVal wb As Excel.Workbook) As Boolean
        On Error GoTo store_Err
        m_Src = wb.ActiveSheet
        m_Src.Copy(After:=wb.Worksheets(wb.Worksheets.Count))
        m_Bak = wb.ActiveSheet
        m_nStored += 1
        m_Bak.Name = BakPrefix & m_nStored
        m_Bak.Visible = Excel.XlSheetVisibility.xlSheetHidden
        m_AllBaks.Add(m_Bak)
        m_Src.Activate()
        Return True
store_Err:
        PR(Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' Puts the cells of the last copy back into the sheet they came from, and drops the copy.
    ''' </summary>
    Public Shared Function undo_proc() As Boolean
        On Error GoTo undo_Err
        If m_Bak Is Nothing Then Return False
        m_Bak.Cells.Copy(m_Src.Cells)
        DeleteSheet(m_Bak)
        m_AllBaks.Remove(m_Bak)
        m_Bak = Nothing
        Return True
undo_Err:
        PR(Err.Description)
        Return False
    End Function

    Public Shared Function ClearAllBackupSheet() As Boolean
        For Each sh As Excel.Worksheet In m_AllBaks
            DeleteSheet(sh)
        Next
        m_AllBaks.Clear()
        m_Bak = Nothing
        Return True
    End Function

    Private Shared Sub DeleteSheet(ByVal sh As Excel.Worksheet)
        On Error Resume Next
        sh.Application.DisplayAlerts = False
        sh.Delete()
        sh.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Writes a diagnostic line to the error output.
    ''' </summary>
    Public Shared Sub PR(ByVal text As String)
        Console.Error.WriteLine("Ixdeto: " & text)
    End Sub
End Class
