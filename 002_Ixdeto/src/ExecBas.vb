Imports Microsoft.Office.Interop

''' <summary>
''' Runs generated VBA in the active workbook of Excel.
''' </summary>
Public Class ExecBas
    Private Const vbext_ct_StdModule As Integer = 1

    ''' <summary>
    ''' Adds the VBA file as a module of the active workbook, runs funName, and removes the module.
    ''' </summary>
    Public Shared Function ExecMacroFun(ByVal file As String, ByVal moduleName As String, ByVal funName As String) As Boolean
        Dim xl As Excel.Application = OpExcel.Instance.GetXlApp
        Dim comps = xl.ActiveWorkbook.VBProject.VBComponents
        Dim comp = comps.Add(vbext_ct_StdModule)
        Try
            comp.Name = moduleName
            comp.CodeModule.AddFromFile(file)
            xl.Run(funName)
        Finally
            comps.Remove(comp)
        End Try
        Return True
    End Function
End Class
