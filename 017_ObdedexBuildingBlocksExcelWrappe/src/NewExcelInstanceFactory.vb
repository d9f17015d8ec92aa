' Starts a fresh hidden Excel application with one blank workbook and screen updating off. When
' the configured path names an existing file, that workbook is replaced by a new one based on the
' file and cell A7 is selected. CreateExcelWindow builds on CreateExcelInstance, passes the result
' through the base class's visibility step, and marks the window as a new instance.
Imports Microsoft.Office.Interop.Excel

Public Class NewExcelInstanceFactory
    Inherits ExcelInstanceFactoryBase

    Dim _filePath As String

    Public Sub New()
        Me.New(String.Empty)
    End Sub

    Public Sub New(ByVal filePath As String)
        _filePath = filePath
    End Sub

    Public Overrides Function CreateExcelInstance() As IAmAExcelInstance
        Dim excelInstance As Application = CreateNewExcelInstance()
        PrepareExcelInstance(excelInstance)
        Return New ExcelInstance(excelInstance)
    End Function

    Public Overrides Function CreateExcelWindow() As IAmAExcelWindow
        Return New ExcelWindow(MakeInstanceVisible(CreateExcelInstance), True)
    End Function

    Private Function CreateNewExcelInstance() As Application
        Dim excelInstance As New ApplicationClass
        excelInstance.WindowState = XlWindowState.xlNormal
        excelInstance.Visible = False
        excelInstance.Workbooks.Add()
        excelInstance.ScreenUpdating = False
        Return excelInstance
    End Function

    Private Sub PrepareExcelInstance(excelInstance As Application)
        If System.IO.File.Exists(_filePath) = True Then
            ' Closing first removes the blank workbook added at startup, so the file-based
            ' workbook is the one that becomes active.
            excelInstance.Workbooks.Close()
            excelInstance.Workbooks.Add(_filePath)
            excelInstance.Range("A7").Select()
        End If
        excelInstance.ActiveWindow.Activate()
    End Sub
End Class
