' Stand-in for Excel's Worksheet (see Application.vb): its cells are kept by row and column.
Imports Microsoft.VisualBasic.FileIO

Public Class Worksheet
    Friend Const MaxRows As Integer = 1048576
    Friend Const MaxColumns As Integer = 16384
    Public ReadOnly Property Parent As Workbook
    Public Property Name As String
    Public Property Visible As XlSheetVisibility = XlSheetVisibility.xlSheetVisible
    Friend ReadOnly Values As New Dictionary(Of Long, Object)
    Friend ReadOnly Merged As New List(Of Range)

    Friend Sub New(ByVal book As Workbook, ByVal sheetName As String)
        Parent = book
        Name = sheetName
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return Parent.Application
        End Get
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Me, 1, 1, MaxRows, MaxColumns)
        End Get
    End Property

    ''' <summary>An address such as A1 or $A$1:$C$4; Nothing when the text is no address.</summary>
    Public Function Range(ByVal address As String) As Range
        ' Whole rows or columns such as A:A and unions such as A1,B2 give Nothing here, though
        ' Excel reads them; for text it cannot read, Excel raises an error instead of returning
        ' Nothing.
        Dim parts As String() = address.Replace("$", "").Trim().ToUpperInvariant().Split(":"c)
        If parts.Length > 2 Then Return Nothing
        Dim r1, c1, r2, c2 As Integer
        If Not ParseCell(parts(0), r1, c1) Then Return Nothing
        r2 = r1 : c2 = c1
        If parts.Length = 2 AndAlso Not ParseCell(parts(1), r2, c2) Then Return Nothing
        Return New Range(Me, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2))
    End Function

    Private Shared Function ParseCell(ByVal text As String, ByRef row As Integer, ByRef col As Integer) As Boolean
        Dim i As Integer = 0
        col = 0
        While i < text.Length AndAlso text(i) >= "A"c AndAlso text(i) <= "Z"c
            col = col * 26 + (AscW(text(i)) - 64)
            i += 1
        End While
        If i = 0 OrElse i > 3 OrElse col > MaxColumns Then Return False
        Return Integer.TryParse(text.Substring(i), Globalization.NumberStyles.None, Nothing, row) AndAlso row >= 1 AndAlso row <= MaxRows
    End Function

    Public Sub Activate()
        Parent.ActiveSheet = Me
    End Sub

    ''' <summary>Puts a copy of this sheet, with its cells, after the given sheet and makes it active, as Excel does.</summary>
    Public Sub Copy(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        Dim sheet As New Worksheet(Parent, Name & " (2)")
        For Each kv In Values
            sheet.Values.Add(kv.Key, kv.Value)
        Next
        sheet.Merged.AddRange(Merged)
        ' With neither Before nor After, Excel puts the copy into a new workbook; this stub
        ' appends it to the end of the same workbook.
        Dim at As Integer = If(After IsNot Nothing, Parent.Worksheets.IndexOf(After) + 1, If(Before IsNot Nothing, Parent.Worksheets.IndexOf(Before), Parent.Worksheets.Count))
        Parent.Worksheets.Insert(at, sheet)
        Parent.ActiveSheet = sheet
    End Sub

    Public Sub Delete()
        ' This stub removes the sheet at once, whereas Excel refuses to delete a workbook's last
        ' visible sheet.
        Parent.Worksheets.Remove(Me)
        If Parent.ActiveSheet Is Me AndAlso Parent.Worksheets.Count > 0 Then Parent.ActiveSheet = Parent.Worksheets(1)
    End Sub

    Friend Shared Function Key(ByVal row As Integer, ByVal col As Integer) As Long
        Return CLng(row) * (MaxColumns + 1) + col
    End Function

    Friend Function CellAt(ByVal k As Long) As Range
        Dim r As Integer = CInt(k \ (MaxColumns + 1)), c As Integer = CInt(k Mod (MaxColumns + 1))
        Return New Range(Me, r, c, r, c)
    End Function

    Friend Sub LoadCsv(ByVal path As String)
        Using parser As New TextFieldParser(path, Text.Encoding.UTF8)
            parser.SetDelimiters(",")
            parser.HasFieldsEnclosedInQuotes = True
            Dim row As Integer = 0
            While Not parser.EndOfData
                row += 1
                Dim fields As String() = parser.ReadFields()
                For col As Integer = 1 To fields.Length
                    If fields(col - 1) <> "" Then Values(Key(row, col)) = fields(col - 1)
                Next
            End While
        End Using
    End Sub

    Friend Sub WriteCsv(ByVal path As String)
        Dim rows As Integer = 0, cols As Integer = 0
        For Each k As Long In Values.Keys
            Dim cell As Range = CellAt(k)
            rows = Math.Max(rows, cell.Row)
            cols = Math.Max(cols, cell.Column)
        Next
        Dim sb As New Text.StringBuilder
        For r As Integer = 1 To rows
            Dim fields As New List(Of String)
            For c As Integer = 1 To cols
                Dim v As Object = Nothing
                Values.TryGetValue(Key(r, c), v)
                Dim s As String = If(v Is Nothing, "", v.ToString())
                If s.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then s = """" & s.Replace("""", """""") & """"
                fields.Add(s)
            Next
            sb.Append(String.Join(",", fields)).Append(vbCrLf)
        Next
        IO.File.WriteAllText(path, sb.ToString(), New Text.UTF8Encoding(False))
    End Sub
End Class
