' Base for factories that hand out Excel instances and windows; derived factories supply both
' creation methods and call the shared helper before wrapping an instance in a window.
Imports [ME] = Microsoft.Office.Interop.Excel

Public MustInherit Class ExcelInstanceFactoryBase
    Implements ICreateAExcelInstance

    Protected Shared Function MakeInstanceVisible(excelInstance As IAmAExcelInstance) As IAmAExcelInstance
        If excelInstance Is Nothing Then Throw New ArgumentNullException(NameOf(excelInstance))
        ' Only an App that really is an interop Application is shown and repainted; any other
        ' object comes back untouched.
        Dim contract As [ME].Application = TryCast(excelInstance.App, [ME].Application)
        If contract IsNot Nothing Then
            contract.Visible = True
            contract.ScreenUpdating = True
        End If
        Return excelInstance
    End Function

    Public MustOverride Function CreateExcelWindow() As IAmAExcelWindow Implements ICreateAExcelInstance.CreateExcelWindow
    Public MustOverride Function CreateExcelInstance() As IAmAExcelInstance Implements ICreateAExcelInstance.CreateExcelInstance
End Class
