Imports System.Runtime.InteropServices
Imports [ME] = Microsoft.Office.Interop.Excel

''' <summary>
''' Holds the Excel application of one instance and follows its window resizes until released.
''' </summary>
Partial Public Class ExcelWindow

    Public Sub New(excelInstance As IAmAExcelInstance, createdWithTemplate As Boolean)
        _managedExcelInstance = excelInstance
        _excelInstance = CType(excelInstance.App, [ME].Application)
        _createdWithTemplate = createdWithTemplate
        ' The current bounds are the baseline the first resize is compared with.
        RememberWindowPosition()
        AddHandler _excelInstance.WindowResize, AddressOf OnWindowResize
    End Sub

    ''' <summary>
    ''' Stops following resizes and lets go of the application; Excel itself keeps running.
    ''' </summary>
    Public Sub ReleaseInstance() Implements IAmAExcelWindow.ReleaseInstance
        If _excelInstance Is Nothing Then Return
        RemoveHandler _excelInstance.WindowResize, AddressOf OnWindowResize
        If Marshal.IsComObject(_excelInstance) Then
            Marshal.ReleaseComObject(_excelInstance)
        End If
        _excelInstance = Nothing
    End Sub
End Class
