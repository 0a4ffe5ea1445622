' Stand-in for Excel's Range (see Application.vb): a rectangle of cells on one sheet.
Public Class Range
    Public ReadOnly Property Worksheet As Worksheet
    Public ReadOnly Property Row As Integer
    Public ReadOnly Property Column As Integer
    Friend ReadOnly LastRow As Integer
    Friend ReadOnly LastColumn As Integer
    ''' <summary>What Count counts: cells, rows (for Rows) or columns (for Columns).</summary>
    Private ReadOnly m_countBy As Char

    Friend Sub New(ByVal sheet As Worksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, Optional ByVal countBy As Char = "c"c)
        Worksheet = sheet
        Row = r1 : Column = c1 : LastRow = r2 : LastColumn = c2
        m_countBy = countBy
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return Worksheet.Application
        End Get
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Worksheet, Row, Column, LastRow, LastColumn)
        End Get
    End Property

    Public ReadOnly Property Rows As Range
        Get
            Return New Range(Worksheet, Row, Column, LastRow, LastColumn, "r"c)
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return New Range(Worksheet, Row, Column, LastRow, LastColumn, "l"c)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Dim rows As Integer = LastRow - Row + 1, cols As Integer = LastColumn - Column + 1
            If m_countBy = "r"c Then Return rows
            If m_countBy = "l"c Then Return cols
            Return rows * cols
        End Get
    End Property

    ''' <summary>The cell at (RowIndex, ColumnIndex) counted from this range's top-left cell.</summary>
    Default Public ReadOnly Property Item(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Range
        Get
            Dim r As Integer = Row + CInt(RowIndex) - 1, c As Integer = Column + CInt(ColumnIndex) - 1
            Return New Range(Worksheet, r, c, r, c)
        End Get
    End Property

    ''' <summary>The top-left cell's value; setting it fills every cell and writes the book back.</summary>
    Public Property Value As Object
        Get
            ' For a multi-cell range this gives only the top-left value, unlike Excel, which
            ' returns a two-dimensional array of all the values.
            Dim v As Object = Nothing
            Worksheet.Values.TryGetValue(Worksheet.Key(Row, Column), v)
            Return v
        End Get
        Set(ByVal v As Object)
            For r As Integer = Row To LastRow
                For c As Integer = Column To LastColumn
                    If v Is Nothing OrElse v.ToString() = "" Then
                        Worksheet.Values.Remove(Worksheet.Key(r, c))
                    Else
                        Worksheet.Values(Worksheet.Key(r, c)) = v
                    End If
                Next
            Next
            Worksheet.Parent.SaveCsv(Worksheet)
        End Set
    End Property

    ''' <summary>The absolute address, such as $A$1 or $A$1:$C$4.</summary>
    Public ReadOnly Property Address As String
        Get
            Dim a As String = "$" & ColumnName(Column) & "$" & Row
            If LastRow = Row AndAlso LastColumn = Column Then Return a
            Return a & ":$" & ColumnName(LastColumn) & "$" & LastRow
        End Get
    End Property

    Private Shared Function ColumnName(ByVal col As Integer) As String
        Dim s As String = ""
        While col > 0
            s = ChrW(65 + (col - 1) Mod 26) & s
            col = (col - 1) \ 26
        End While
        Return s
    End Function

    Private Function Contains(ByVal r As Range) As Boolean
        Return r.Row >= Row AndAlso r.LastRow <= LastRow AndAlso r.Column >= Column AndAlso r.LastColumn <= LastColumn
    End Function

    ''' <summary>True when this range's top-left cell lies in a merged area.</summary>
    Public ReadOnly Property MergeCells As Boolean
        Get
            ' Only the top-left cell is checked, unlike Excel, which returns Null when the range
            ' is only partly merged.
            Return MergeArea IsNot Me
        End Get
    End Property

    ''' <summary>The merged area holding the top-left cell, or the range itself when none does.</summary>
    Public ReadOnly Property MergeArea As Range
        Get
            Dim cell As Range = Item(1, 1)
            For Each m As Range In Worksheet.Merged
                If m.Contains(cell) Then Return m
            Next
            Return Me
        End Get
    End Property

    Public Sub Merge()
        Worksheet.Merged.RemoveAll(Function(m) Contains(m))
        Worksheet.Merged.Add(Me)
    End Sub

    Public Sub [Select]()
        ' The sheet need not be active here, unlike Excel, where selecting a range on an inactive
        ' sheet fails.
        Application.Selection = Me
    End Sub

    ''' <summary>Copies the cells of this range onto the same-sized block at Destination's top-left cell.</summary>
    Public Sub Copy(ByVal Destination As Range)
        ' Only values are copied here; Excel's Copy also carries formats, formulas and merged
        ' areas.
        Dim dr As Integer = Destination.Row - Row, dc As Integer = Destination.Column - Column
        Dim target As Worksheet = Destination.Worksheet
        Dim block As New Range(target, Row + dr, Column + dc, LastRow + dr, LastColumn + dc)
        Dim source = Worksheet.Values.Where(Function(kv) Contains(Worksheet.CellAt(kv.Key))).ToList()
        For Each k In target.Values.Keys.Where(Function(key) block.Contains(target.CellAt(key))).ToList()
            target.Values.Remove(k)
        Next
        For Each kv In source
            Dim cell As Range = Worksheet.CellAt(kv.Key)
            target.Values(Worksheet.Key(cell.Row + dr, cell.Column + dc)) = kv.Value
        Next
        target.Parent.SaveCsv(target)
    End Sub

    ''' <summary>Borders are accepted and nothing is drawn.</summary>
    Public ReadOnly Property Borders(ByVal Index As XlBordersIndex) As Border
        Get
            Return New Border
        End Get
    End Property
End Class

Public Class Border
    Public Property LineStyle As Object
    Public Property ColorIndex As Object
    Public Property TintAndShade As Object
    Public Property Weight As Object
End Class

Public Enum XlBordersIndex
    xlEdgeLeft = 7
    xlEdgeTop = 8
    xlEdgeBottom = 9
    xlEdgeRight = 10
End Enum

Public Enum XlLineStyle
    xlContinuous = 1
End Enum

Public Enum XlColorIndex
    xlColorIndexAutomatic = -4105
End Enum

Public Enum XlBorderWeight
    xlMedium = -4138
End Enum
