Imports Microsoft.Office.Interop

Public Class CtlNameRle

    ''' <summary>
    ''' S tags the rule-selection list and D the operation-target list.
    ''' </summary>
    Public Const STAG As String = "S"
    Public Const DTAG As String = "D"
    '   函数标记
    Public Const ROWTAG As String = "_hl_r_"
    Public Const COLTAG As String = "_hl_c_"

End Class
