''' <summary>
''' Tracks links between labels: each RelateItem pairs a source label and a target label with the
''' background color both are painted in. RelateMag keeps the links in rtLst and the colors in use
''' as keys of clr.
''' </summary>
Public Class RelateItem
    Public s As HLabel
    Public d As HLabel

    Public bkColor As System.Drawing.Color
End Class

Public Class RelateMag
    Public clr As New System.Collections.Generic.Dictionary(Of System.Drawing.Color, String)
    Public rtLst As New System.Collections.Generic.List(Of RelateItem)

    Public Function ClearData()
        rtLst.Clear()
        clr.Clear()
    End Function
    ''' <summary>
    ''' First removes every link that shares the source name or the target name, freeing its color
    ''' and resetting both of its labels. For example, with A-X and B-Y, adding A-Y leaves only A-Y.
    ''' The loop runs backward, so Remove skips no item.
    ''' </summary>
    Public Function AddRelate(ByVal s As HLabel, ByVal d As HLabel) As Boolean
        Dim rt As RelateItem
        For i = rtLst.Count - 1 To 0 Step -1
            rt = rtLst(i)
            If rt.s.Name = s.Name Or rt.d.Name = d.Name Then
                DelOneColor(rt.bkColor)
                rt.d.ResetBkColor()
                rt.s.ResetBkColor()
                rtLst.Remove(rt)

            End If
        Next
        rt = New RelateItem
        rt.s = s
        rt.d = d
        rt.bkColor = GenOneColor()
        rtLst.Add(rt)
        s.SetNewBkColor(rt.bkColor)
        d.SetNewBkColor(rt.bkColor)
        Return True
    End Function
    Private Function GenOneColor() As System.Drawing.Color
        ' The seed is Now.Millisecond Mod 20, one of 20 values. Each channel is drawn from 100 to
        ' 249, and after 101 tries without an unused color the result is White, which is not added
        ' to clr.
        Dim r As New Random(System.DateTime.Now.Millisecond Mod 20)
        Dim rRet As Drawing.Color
        Dim rr, rb, rg
        For i = 0 To 100
            rr = r.Next(100, 250)
            rg = r.Next(100, 250)
            rb = r.Next(100, 250)
            rRet = Drawing.Color.FromArgb(rr, rg, rb)
            If Not clr.ContainsKey(rRet) Then
                clr.Add(rRet, " ")
                Return rRet
            End If
        Next

        Return Drawing.Color.White
    End Function
    Private Function DelOneColor(ByVal c As System.Drawing.Color)
        If clr.ContainsKey(c) Then
            clr.Remove(c)
        End If

    End Function

End Class
