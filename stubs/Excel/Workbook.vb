' Stand-in for Excel's Workbook, Sheets and the macro project (see Application.vb).
Public Class Workbook
    Public ReadOnly Property Application As Application
    Public ReadOnly Property Worksheets As New Sheets
    Public Property ActiveSheet As Worksheet
    Public ReadOnly Property VBProject As New VBProject
    ''' <summary>The CSV file the first sheet is kept in; Nothing when the book lives in memory only.</summary>
    Friend ReadOnly FilePath As String

    Friend Sub New(ByVal app As Application, ByVal csvPath As String)
        Application = app
        FilePath = csvPath
        Dim sheet As Worksheet
        If String.IsNullOrEmpty(csvPath) Then
            sheet = New Worksheet(Me, "Sheet1")
        Else
            sheet = New Worksheet(Me, IO.Path.GetFileNameWithoutExtension(csvPath))
            If IO.File.Exists(csvPath) Then sheet.LoadCsv(csvPath)
        End If
        Worksheets.Insert(0, sheet)
        ActiveSheet = sheet
    End Sub

    ''' <summary>Writes the first sheet back to the CSV file, if the book came from one.</summary>
    Friend Sub SaveCsv(ByVal sheet As Worksheet)
        If Not String.IsNullOrEmpty(FilePath) AndAlso Worksheets.IndexOf(sheet) = 0 Then sheet.WriteCsv(FilePath)
    End Sub
End Class

Public Class Sheets
    Implements IEnumerable(Of Worksheet)

    Private ReadOnly m_list As New List(Of Worksheet)

    ''' <summary>A sheet by its 1-based position or by its name.</summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
        Get
            If TypeOf Index Is String Then Return Find(Index)
            Return m_list(CInt(Index) - 1)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return m_list.Count
        End Get
    End Property

    Friend Function Find(ByVal name As String) As Worksheet
        Return m_list.FirstOrDefault(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Friend Function IndexOf(ByVal sheet As Worksheet) As Integer
        Return m_list.IndexOf(sheet)
    End Function

    Friend Sub Insert(ByVal index As Integer, ByVal sheet As Worksheet)
        m_list.Insert(index, sheet)
    End Sub

    Friend Sub Remove(ByVal sheet As Worksheet)
        m_list.Remove(sheet)
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of Worksheet) Implements IEnumerable(Of Worksheet).GetEnumerator
        Return m_list.GetEnumerator()
    End Function

    Private Function GetEnumeratorUntyped() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
        Return m_list.GetEnumerator()
    End Function
End Class

Public Enum XlSheetVisibility
    xlSheetVisible = -1
    xlSheetHidden = 0
End Enum

''' <summary>The workbook's macro project: its modules hold code, which the stand-in never runs.</summary>
Public Class VBProject
    Public ReadOnly Property VBComponents As New VBComponents
End Class

Public Class VBComponents
    Inherits List(Of VBComponent)

    Public Overloads Function Add(ByVal ComponentType As Integer) As VBComponent
        Dim comp As New VBComponent
        MyBase.Add(comp)
        Return comp
    End Function
End Class

Public Class VBComponent
    Public Property Name As String
    Public ReadOnly Property CodeModule As New CodeModule
End Class

Public Class CodeModule
    Public ReadOnly Property Lines As New Text.StringBuilder

    Public Sub AddFromFile(ByVal FileName As String)
        Lines.Append(IO.File.ReadAllText(FileName))
    End Sub
End Class
