' Fills a destination Excel area from a source area by matching header text. Source header ranges
' from the relation list are read into a dictionary that maps a joined header key to the text of
' the matching source data cell. Destination header ranges are split into ordered groups and
' walked to build one key per target cell, with that cell's row and column. Each target key found
' in the dictionary has its value written into the destination data range. Init must be called
' before DoFillData, which runs clearing, grouping, dictionary, key list and writing in that order
' because each step reads what the one before it filled.
Option Explicit On

Imports Microsoft.Office.Interop

Public Class AutoFillAlg
    ''' <summary>
    ''' Source area: its aType picks the dictionary builder, and its dRng holds the values that are
    ''' copied.
    ''' </summary>
    Private s As RelateArea
    ''' <summary>
    ''' Destination area: its aType picks the key builder, and its dRng receives the written values.
    ''' </summary>
    Private d As RelateArea
    ''' <summary>
    ''' Each relation item pairs a source header range (ri.s) with a destination header range
    ''' (ri.d), and the list order decides how destination ranges are grouped.
    ''' </summary>
    Private rtMag As RelateMag

    ''' <summary>
    ''' Source header groups: A holds the RngType.R ranges and B holds the RngType.C ranges.
    ''' </summary>
    Private SrcSM As New SepMag
    ''' <summary>
    ''' Destination header groups A, B and C, filled by InitSM.
    ''' </summary>
    Private DstSM As New SepMag

    ''' <summary>
    ''' Maps a joined header key to the source cell text; a repeated key gets the later text
    ''' appended after ValueSep, so "3" followed by "5" gives "3,5".
    ''' </summary>
    Private SrcDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' Placed between the texts of separate header cells, so a source key and a destination key
    ''' match only when every header text and the order of the parts agree.
    ''' </summary>
    Private Const dicSep As String = "#j["
    ''' <summary>
    ''' One entry per destination cell to fill, holding its key and its 1-based row and column
    ''' inside d.dRng.
    ''' </summary>
    Private DstLst As New List(Of PTItem)

    Private ValueSep As String = ","
    ''' <summary>
    ''' Passed unchanged to every ReadRangeV call.
    ''' </summary>
    Private m_bMergeSame As Boolean = True

    Sub New()
    End Sub

    ''' <summary>
    ''' Only stores the references; grouping and reading happen later in DoFillData.
    ''' </summary>
    Public Sub Init(ByRef _s As RelateArea, ByRef _d As RelateArea, ByRef _rtMag As RelateMag)
        s = _s
        d = _d
        rtMag = _rtMag
    End Sub

    Public Function DoFillData()
        ' 清零
        Me.ClearData()

        ' 初始化源、目标分类 
        Me.InitSM()

        ' 生成源数据词典
        Me.GenSrcDic()

        ' 生成目标顺序列表
        Me.GenDstLst()

        ' 写数据到目标区域 
        Me.DoWriteDataRange()

        Return Nothing


    End Function
    Public Sub SetValueSep(ByVal v As String)
        ValueSep = v
    End Sub

    Public Sub SetMergeSameFlg(ByVal b As Boolean)
        m_bMergeSame = b
    End Sub
    ''' <summary>
    ''' Resets all working state, so a second DoFillData call does not add groups, keys or values on
    ''' top of the previous run.
    ''' </summary>
    Public Function ClearData()
        SrcDic.Clear()
        DstLst.Clear()
        SrcSM.Clear()
        DstSM.Clear()

        Return Nothing
    End Function

    ''' <summary>
    ''' Each source range goes to A if row-type or to B if column-type, and other types are dropped.
    ''' Destination ranges keep relation order and are split by type: A is the leading run sharing
    ''' the first type, B is only the next range, and C is every range after it, with its type kept.
    ''' </summary>
    Private Function InitSM() As Boolean
        If rtMag.rtLst.Count <= 0 Then
            Return False
        End If
        Dim A_startIndex As Integer = 0
        Dim A_endIndex As Integer = -1
        Dim A_type As RngType
        Dim B_startIndex As Integer = -1
        Dim B_end_index As Integer = -1
        Dim B_type As RngType = RngType.Area
        Dim C_startIndex As Integer = -1
        Dim C_end_index As Integer = -1

        Dim i As Integer

        Dim lst As New List(Of Excel.Range)
        Dim TypeLst As New List(Of RngType)

        SrcSM.A_Type = RngType.R
        SrcSM.B_Type = RngType.C

        For Each ri As RelateItem In rtMag.rtLst
            If ri.s.m_rngType = RngType.R Then
                SrcSM.A_rngs.Add(ri.s.m_range)
            ElseIf ri.s.m_rngType = RngType.C Then
                SrcSM.B_rngs.Add(ri.s.m_range)
            End If

            lst.Add(ri.d.m_range)
            TypeLst.Add(ri.d.m_rngType)
        Next

        If lst.Count <= 0 Then
            Return False
        End If

        A_type = TypeLst(0)
        B_type = RngType.Area
        A_startIndex = 0
        A_endIndex = -1
        B_startIndex = -1
        B_end_index = -1
        C_startIndex = -1
        C_end_index = -1

        ' For example, types R, R, C, R, C give A = indexes 0 to 1, B = index 2 and C = indexes 3
        ' to 4; if all types are R, A takes everything and B and C stay empty.
        For i = 0 To TypeLst.Count - 1
            If TypeLst(i) <> A_type Then
                B_startIndex = i
                B_type = TypeLst(i)
                Exit For
            End If
        Next

        ' B_startIndex cannot be 0 here because index 0 always matches A_type, so this branch
        ' means a differing type was found.
        If B_startIndex > 0 Then
            A_endIndex = B_startIndex - 1
            B_end_index = B_startIndex
            ' When B is the last range, the C indexes stay -1 and the C loop below is skipped.
            If B_startIndex < lst.Count - 1 Then
                C_startIndex = B_startIndex + 1
                C_end_index = lst.Count - 1
            End If
        Else
            A_endIndex = lst.Count - 1
        End If

        If A_startIndex >= 0 Then
            For i = A_startIndex To A_endIndex
                DstSM.A_rngs.Add(lst(i))
            Next
            DstSM.A_Type = A_type
        End If

        If B_startIndex >= 0 Then
            For i = B_startIndex To B_end_index
                DstSM.B_rngs.Add(lst(i))
            Next
            DstSM.B_Type = B_type
        End If

        If C_startIndex >= 0 Then
            For i = C_startIndex To C_end_index
                DstSM.C_rngs.Add(lst(i))
                DstSM.C_rngsType.Add(TypeLst(i))
            Next
        End If

    End Function

    ''' <summary>
    ''' Returns the largest cell count of any range in the list; callers use it as the loop bound,
    ''' so every position up to the longest range is read for all ranges. An empty list gives 0, so
    ''' the callers' loops do not run.
    ''' </summary>
    Public Function GetRangeListMaxCellsCount(ByVal lst As List(Of Excel.Range)) As Integer
        On Error Resume Next
        Dim ret As Integer = 0
        Dim rg As Excel.Range

        For Each rg In lst
            If rg.Cells.Count > ret Then
                ret = rg.Cells.Count
            End If
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Reads cell (1, index) of each range, the index-th cell along a one-row header, and joins the
    ''' texts with dicSep in list order; two ranges reading "East" and "Q1" give "East#j[Q1".
    ''' </summary>
    Public Function GenRangeLisString_Row(ByVal lst As List(Of Excel.Range), ByVal index As Integer) As String
        On Error Resume Next
        Dim ret As String = ""
        Dim i As Integer

        For i = 0 To lst.Count - 1
            ' The first text gets no leading separator, so keys from every builder share the same
            ' shape.
            If i = 0 Then
                ret = OpExcel.Instance.ReadRangeV(lst(i).Cells(1, index), m_bMergeSame)
            Else
                ret = ret & dicSep & OpExcel.Instance.ReadRangeV(lst(i).Cells(1, index), m_bMergeSame)
            End If

        Next
        Return ret
    End Function

    ''' <summary>
    ''' Reads cell (index, 1), the index-th cell down a one-column header, and joins the texts the
    ''' same way as the row version.
    ''' </summary>
    Public Function GenRangeLisString_Col(ByVal lst As List(Of Excel.Range), ByVal index As Integer) As String
        On Error Resume Next
        Dim ret As String = ""
        Dim i As Integer

        For i = 0 To lst.Count - 1
            If i = 0 Then
                ret = OpExcel.Instance.ReadRangeV(lst(i).Cells(index, 1), m_bMergeSame)
            Else
                ret = ret & dicSep & OpExcel.Instance.ReadRangeV(lst(i).Cells(index, 1), m_bMergeSame)
            End If

        Next
        Return ret
    End Function

    ''' <summary>
    ''' One builder runs when aType is RC, Row or Col; any other value leaves SrcDic empty, so
    ''' nothing is written.
    ''' </summary>
    Public Function GenSrcDic()
        If s.aType = ATType.RC Then
            Me.GenDicSrc_RC()
        End If

        If s.aType = ATType.Row Then
            Me.GenDicSrc_Row()
        End If

        If s.aType = ATType.Col Then
            Me.GenDicSrc_Col()
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' The key is the row-header texts at position r, then dicSep, then the column-header texts at
    ''' position c. The value comes from data row c, column r, because r counts along the row
    ''' headers and c counts down the column headers. For example, r = 2 reading "East" and c = 3
    ''' reading "Q1" give key "East#j[Q1" and the text of s.dRng.Cells(3, 2).
    ''' </summary>
    Public Function GenDicSrc_RC()
        Dim r As Integer
        Dim c As Integer
        Dim keys As String = ""
        Dim rStr As String = ""
        Dim colStr As String = ""
        Dim v As String = ""
        Dim r_count As Integer
        Dim c_count As Integer


        r_count = Me.GetRangeListMaxCellsCount(SrcSM.A_rngs)
        c_count = Me.GetRangeListMaxCellsCount(SrcSM.B_rngs)

        For r = 1 To r_count
            rStr = Me.GenRangeLisString_Row(SrcSM.A_rngs, r)

            For c = 1 To c_count
                colStr = Me.GenRangeLisString_Col(SrcSM.B_rngs, c)

                keys = rStr & dicSep & colStr

                v = OpExcel.Instance.ReadRangeV(s.dRng.Cells(c, r), m_bMergeSame)

                If SrcDic.ContainsKey(keys) Then
                    SrcDic(keys) = SrcDic(keys) & ValueSep & v
                Else
                    SrcDic.Add(keys, v)
                End If
            Next
        Next

        Return Nothing
    End Function


    ''' <summary>
    ''' Uses only the row-type headers; position r maps to column r of the first data row.
    ''' </summary>
    Public Function GenDicSrc_Row()
        Dim r As Integer

        Dim keys As String = ""
        Dim rStr As String = ""

        Dim v As String = ""
        Dim r_count As Integer


        r_count = Me.GetRangeListMaxCellsCount(SrcSM.A_rngs)

        For r = 1 To r_count
            rStr = Me.GenRangeLisString_Row(SrcSM.A_rngs, r)
            keys = rStr

            v = OpExcel.Instance.ReadRangeV(s.dRng.Cells(1, r), m_bMergeSame)

            If SrcDic.ContainsKey(keys) Then
                SrcDic(keys) = SrcDic(keys) & ValueSep & v
            Else
                SrcDic.Add(keys, v)
            End If

        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Uses only the column-type headers; position c maps to row c of the first data column.
    ''' </summary>
    Public Function GenDicSrc_Col()
        Dim c As Integer

        Dim keys As String = ""
        Dim colStr As String = ""

        Dim v As String = ""
        Dim c_count As Integer

        c_count = Me.GetRangeListMaxCellsCount(SrcSM.B_rngs)

        For c = 1 To c_count
            colStr = Me.GenRangeLisString_Col(SrcSM.B_rngs, c)
            keys = colStr

            v = OpExcel.Instance.ReadRangeV(s.dRng.Cells(c, 1), m_bMergeSame)

            If SrcDic.ContainsKey(keys) Then
                SrcDic(keys) = SrcDic(keys) & ValueSep & v
            Else
                SrcDic.Add(keys, v)
            End If

        Next

        Return Nothing

    End Function


    ''' <summary>
    ''' Same dispatch as GenSrcDic, but keyed on the destination area type.
    ''' </summary>
    Public Function GenDstLst()

        If d.aType = ATType.RC Then
            Me.GenDst_RC()
        End If

        If d.aType = ATType.Row Then
            Me.GenDst_Row()
        End If

        If d.aType = ATType.Col Then
            Me.GenDst_Col()
        End If

        Return Nothing

    End Function
    ''' <summary>
    ''' The type of destination group A decides which builder walks it in the outer loop; any other
    ''' type adds no keys.
    ''' </summary>
    Public Function GenDst_RC()
        ' 对于rc区域，rc两组分开分析
        If DstSM.A_Type = RngType.R Then
            Me.GenDst_RC_Row()
        ElseIf DstSM.A_Type = RngType.C Then
            Me.GenDst_RC_Col()
        End If

        Return Nothing

    End Function
    ''' <summary>
    ''' Builds the key tail from group C: row-type ranges are read at column rIndex and column-type
    ''' ranges at row cIndex, joined with dicSep. An empty group gives "", so the caller leaves the
    ''' tail off.
    ''' </summary>
    Public Function GenRangeLisString_PartC(ByVal Lst As List(Of Excel.Range), ByVal TypeLst As List(Of RngType), ByVal rIndex As Integer, ByVal cIndex As Integer) As String
        On Error Resume Next
        Dim ret As String = ""

        Dim rt As RngType
        Dim i As Integer

        For i = 0 To Lst.Count - 1
            rt = TypeLst(i)
            If rt = RngType.R Then
                If i = 0 Then
                    ret = OpExcel.Instance.ReadRangeV(Lst(i).Cells(1, rIndex), m_bMergeSame)
                Else
                    ret = ret & dicSep & OpExcel.Instance.ReadRangeV(Lst(i).Cells(1, rIndex), m_bMergeSame)
                End If

            ElseIf rt = RngType.C Then
                If i = 0 Then
                    ret = OpExcel.Instance.ReadRangeV(Lst(i).Cells(cIndex, 1), m_bMergeSame)
                Else
                    ret = ret & dicSep & OpExcel.Instance.ReadRangeV(Lst(i).Cells(cIndex, 1), m_bMergeSame)
                End If
            End If

        Next
        Return ret
    End Function
    ''' <summary>
    ''' Group A is row-type and walked by column ra, and group B is read down its rows by rb. A's
    ''' text goes before B's, matching the row-then-column order of GenDicSrc_RC, and the target
    ''' cell is row rb, column ra.
    ''' </summary>
    Public Function GenDst_RC_Row()

        Dim ra_count As Integer
        Dim rb_count As Integer
        Dim ra As Integer
        Dim rb As Integer
        Dim rAStr As String = ""
        Dim rBStr As String = ""
        Dim t_rStr As String = ""
        Dim rStr As String = ""

        ' 计算，获取大小
        ra_count = Me.GetRangeListMaxCellsCount(DstSM.A_rngs)
        rb_count = Me.GetRangeListMaxCellsCount(DstSM.B_rngs)

        Dim pt As PTItem

        For ra = 1 To ra_count
            rAStr = Me.GenRangeLisString_Row(DstSM.A_rngs, ra)

            For rb = 1 To rb_count
                rBStr = Me.GenRangeLisString_Col(DstSM.B_rngs, rb)

                t_rStr = Me.GenRangeLisString_PartC(DstSM.C_rngs, DstSM.C_rngsType, ra, rb)

                ' Without a C tail the key has the same row-then-column shape that GenDicSrc_RC
                ' builds.
                If t_rStr = "" Then
                    rStr = rAStr & dicSep & rBStr
                Else
                    rStr = rAStr & dicSep & rBStr & dicSep & t_rStr
                End If


                pt = New PTItem
                pt.key = rStr
                pt.r = rb
                pt.c = ra

                DstLst.Add(pt)

            Next
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Group A is column-type and walked by row ra, and group B is read along its columns by rb.
    ''' B's text goes first so the key still puts row-header text before column-header text, and the
    ''' target cell is row ra, column rb. PartC therefore receives rb as its column and ra as its
    ''' row.
    ''' </summary>
    Public Function GenDst_RC_Col()

        Dim ra_count As Integer
        Dim rb_count As Integer
        Dim ra As Integer
        Dim rb As Integer
        Dim rbs As String = ""
        Dim cas As String = ""
        Dim t_rStr As String = ""
        Dim rStr As String = ""

        ' 计算，获取大小
        ra_count = Me.GetRangeListMaxCellsCount(DstSM.A_rngs)
        rb_count = Me.GetRangeListMaxCellsCount(DstSM.B_rngs)

        Dim pt As PTItem

        For ra = 1 To ra_count
            cas = Me.GenRangeLisString_Col(DstSM.A_rngs, ra)

            For rb = 1 To rb_count
                rbs = Me.GenRangeLisString_Row(DstSM.B_rngs, rb)

                t_rStr = Me.GenRangeLisString_PartC(DstSM.C_rngs, DstSM.C_rngsType, rb, ra)
                If t_rStr = "" Then
                    rStr = rbs & dicSep & cas
                Else
                    rStr = rbs & dicSep & cas & dicSep & t_rStr
                End If


                pt = New PTItem
                pt.key = rStr
                pt.r = ra
                pt.c = rb

                DstLst.Add(pt)

            Next
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' One key per column position of destination group A, aimed at the first row of d.dRng.
    ''' </summary>
    Public Function GenDst_Row()

        Dim ra_count As Integer
        Dim ra As Integer

        Dim rstr As String = ""


        ra_count = Me.GetRangeListMaxCellsCount(DstSM.A_rngs)

        Dim pt As PTItem

        For ra = 1 To ra_count
            rstr = Me.GenRangeLisString_Row(DstSM.A_rngs, ra)

            pt = New PTItem
            pt.key = rstr
            pt.r = 1
            pt.c = ra

            DstLst.Add(pt)

        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' One key per row position of destination group A, aimed at the first column of d.dRng.
    ''' </summary>
    Public Function GenDst_Col()
        Dim ra_count As Integer
        Dim ra As Integer

        Dim rstr As String = ""

        ra_count = Me.GetRangeListMaxCellsCount(DstSM.A_rngs)

        Dim pt As PTItem

        For ra = 1 To ra_count
            rstr = Me.GenRangeLisString_Col(DstSM.A_rngs, ra)

            pt = New PTItem
            pt.key = rstr
            pt.r = ra
            pt.c = 1

            DstLst.Add(pt)

        Next

        Return Nothing

    End Function
    ''' <summary>
    ''' Each destination key with a source entry writes that text, possibly several values joined by
    ''' ValueSep, into d.dRng at the recorded row and column. Keys without a match leave their cell
    ''' untouched.
    ''' </summary>
    Private Function DoWriteDataRange()
        Dim srcKey As String
        Dim srcValue As String

        For Each dst As PTItem In DstLst
            srcKey = dst.key
            If (SrcDic.ContainsKey(srcKey) = False) Then
                Continue For
            End If

            srcValue = SrcDic(srcKey)

            d.dRng.Cells(dst.r, dst.c).Value = srcValue
        Next

        Return Nothing

    End Function

End Class
