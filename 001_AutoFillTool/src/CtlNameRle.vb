Imports Microsoft.Office.Interop

Public Class CtlNameRle

    ''' <summary>
    ''' STAG tags the source field labels and DTAG the target field labels.
    ''' </summary>
    Public Const STAG As String = "S"
    Public Const DTAG As String = "D"
    '   函数标记
    Public Const ROWTAG As String = "_hl_r_"
    Public Const COLTAG As String = "_hl_c_"

End Class
