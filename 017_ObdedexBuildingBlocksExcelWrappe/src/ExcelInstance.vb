' Wraps an Excel interop Application so callers see only an untyped App, a check for an active
' window and a way to activate it, while code in this assembly reaches the typed object through
' InternalApp. The Friend constructor means only this assembly creates these wrappers.
Imports [ME] = Microsoft.Office.Interop.Excel

Public Class ExcelInstance
    Implements IAmAExcelInstance

    Private ReadOnly _excelInstance As [ME].Application
    Public ReadOnly Property App As Object Implements IAmAExcelInstance.App
        Get
            Return _excelInstance
        End Get
    End Property

    Friend ReadOnly Property InternalApp As [ME].Application
        Get
            Return _excelInstance
        End Get
    End Property

    Public ReadOnly Property ActiveWindowIsSet As Boolean Implements IAmAExcelInstance.ActiveWindowIsSet
        Get
            Return _excelInstance.ActiveWindow IsNot Nothing
        End Get
    End Property

    Friend Sub New(excelInstance As [ME].Application)
        _excelInstance = excelInstance
    End Sub

    Public Sub ActivateActiveWindow() Implements IAmAExcelInstance.ActivateActiveWindow
        ' Requires an active window: ActiveWindow is Nothing when none exists, so callers test
        ' ActiveWindowIsSet first.
        _excelInstance.ActiveWindow.Activate()
    End Sub
End Class
