' Wraps a running or newly created Excel Application COM object behind IWrapExcel. The instance
' comes from the injected factory on first use and is kept in one shared field. Workbooks and
' active sheets are handed out wrapped in Workbook and Worksheet objects. ReleaseExcel restores
' the user interface and drops the COM reference while leaving Excel running. TerminateExcel
' closes every workbook and quits Excel. Dispose goes through ReleaseExcel, so disposing never
' quits Excel.
Imports Microsoft.Office.Interop.Excel

Public Class Excel
  Implements IDisposable, IWrapExcel

  ''' <summary>
  ''' ProgID used only to check whether Excel is registered on the machine.
  ''' </summary>
  Private Const RegistryKeyExcel = "Excel.Application"

  Private ReadOnly _excelFactory As ICreateAExcelInstance
  ''' <summary>
  ''' Filled lazily by GetCurrentExcelIfNotAlreadDone and reset to Nothing after release or
  ''' termination, so the next call asks the factory for a fresh instance.
  ''' </summary>
  Private _excelInstance As Microsoft.Office.Interop.Excel.Application

#Region "Plumbing"
  '' To detect redundant calls
  Private _isDisposedValue As Boolean

  Public Sub New(factory As ICreateAExcelInstance)
    _excelFactory = factory
  End Sub

#Region "disposing"
  ' This code added by Visual Basic to correctly implement the disposable pattern.

  Protected Overridable Sub Dispose(disposing As Boolean)
    ' Only a live instance is released, and Excel itself keeps running, made visible and
    ' interactive again by WakeupExcel.
    If Not _isDisposedValue Then
      If Not _excelInstance Is Nothing Then
        ReleaseExcel()
      End If
    End If
    _isDisposedValue = True
  End Sub

  ' This code added by Visual Basic to correctly implement the disposable pattern.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

#End Region


  Public Function GetExcelIsInstalled() As Boolean Implements IWrapExcel.GetExcelIsInstalled
    ' Returns Nothing when the ProgID is not registered, which yields False.
    Dim excelType = ProgIdLookup.GetTypeFromProgID(RegistryKeyExcel)
    Return Not (excelType Is Nothing)
  End Function


  Public Sub UseCurrentOrDefaultExcelInstance() Implements IWrapExcel.UseCurrentOrDefaultExcelInstance
    Dim excelInstance As IAmAExcelInstance
    ' The factory decides whether to attach to a running Excel or start one; only its App object
    ' is kept.
    excelInstance = _excelFactory.CreateExcelInstance()
    _excelInstance = excelInstance.App
  End Sub


  Public Sub SwitchOfInteractivity() Implements IWrapExcel.SwitchOfInteractivity
    GetCurrentExcelIfNotAlreadDone()
    _excelInstance.Interactive = False
  End Sub


  Public Function GetActiveBookAndSheet() As Tuple(Of IAmAWorkbook, IAmAWorksheet) Implements IWrapExcel.GetActiveBookAndSheet
    GetCurrentExcelIfNotAlreadDone()

    Dim xlsWorkbook = _excelInstance.ActiveWorkbook
    ' With no open workbook, both tuple items are Nothing.
    If xlsWorkbook Is Nothing Then Return New Tuple(Of IAmAWorkbook, IAmAWorksheet)(Nothing, Nothing)

    Dim xlsSheet = GetWorksheet(xlsWorkbook)
    Return New Tuple(Of IAmAWorkbook, IAmAWorksheet)(New Workbook(xlsWorkbook), xlsSheet)
  End Function

  Private Shared Function GetWorksheet(workbook As Microsoft.Office.Interop.Excel.Workbook) As Worksheet
    Dim xlsStandardSheet As Microsoft.Office.Interop.Excel.Worksheet
    xlsStandardSheet = workbook.ActiveSheet
    Dim xlsSheet As Worksheet = Nothing
    ' With no active sheet, the tuple's sheet item stays Nothing while the workbook is still
    ' wrapped.
    If Not xlsStandardSheet Is Nothing Then
      xlsSheet = New Worksheet(xlsStandardSheet)
    End If
    Return xlsSheet
  End Function


  Public Function GetAllWorkbooks() As IReadOnlyCollection(Of IAmAWorkbook) Implements IWrapExcel.GetAllWorkbooks
    GetCurrentExcelIfNotAlreadDone()

    Dim workbooks = New List(Of IAmAWorkbook)
    For Each ele In _excelInstance.Workbooks
      ' TryCast skips collection entries that are not workbooks instead of throwing.
      Dim xlsWb As Microsoft.Office.Interop.Excel.Workbook = TryCast(ele, Microsoft.Office.Interop.Excel.Workbook)
      If Not xlsWb Is Nothing Then workbooks.Add(New Workbook(xlsWb))
    Next
    Return New System.Collections.ObjectModel.ReadOnlyCollection(Of IAmAWorkbook)(workbooks)
  End Function


  Public Function GetCurrentSelectedCell() As String Implements IWrapExcel.GetCurrentSelectedCell
    GetCurrentExcelIfNotAlreadDone()
    Dim cell As Microsoft.Office.Interop.Excel.Range
    ' If the selection is not a range, such as a shape or chart, TryCast gives Nothing and the
    ' empty address is returned.
    cell = TryCast(_excelInstance.Selection, Microsoft.Office.Interop.Excel.Range)
    Dim address As String = ""
    If Not cell Is Nothing Then
      ' With default absolute flags, a selection of column 2, row 3 gives "$B$3".
      address = cell.Address(, , XlReferenceStyle.xlA1)
    End If

    Return address
  End Function


  Private Shared Function AddWorksheet(workbook As Microsoft.Office.Interop.Excel.Workbook, worksheetName As String) As Microsoft.Office.Interop.Excel.Worksheet
    Dim sheet As Microsoft.Office.Interop.Excel.Worksheet
    ' Passing the last sheet as the After argument appends the new sheet at the end of the
    ' workbook.
    sheet = workbook.Worksheets.Add(,
                                     workbook.Worksheets(workbook.Worksheets.Count))
    sheet.Name = worksheetName
    Return sheet
  End Function

  Public Sub ParalyzeExcel() Implements IWrapExcel.ParalyzeExcel
    ' Expects an instance to be obtained already, because unlike the other public methods it does
    ' not fetch one.
    _excelInstance.Calculation = XlCalculation.xlCalculationManual
    _excelInstance.ScreenUpdating = False
  End Sub

  Public Sub WakeupExcel() Implements IWrapExcel.WakeupExcel
    GetCurrentExcelIfNotAlreadDone()
    _excelInstance.ScreenUpdating = True
    _excelInstance.Calculation = XlCalculation.xlCalculationAutomatic
    _excelInstance.Visible = True
    _excelInstance.Interactive = True
  End Sub

  Public Sub ReleaseExcel() Implements IWrapExcel.ReleaseExcel
    If Not _excelInstance Is Nothing Then
      ' Restores screen updating, calculation, visibility and interactivity before letting go, so
      ' the user is left with a usable Excel.
      WakeupExcel()
      ReleaseComObject(_excelInstance)
      _excelInstance = Nothing
    End If
  End Sub

  Public Sub TerminateExcel() Implements IWrapExcel.TerminateExcel
    ' WakeupExcel fetches an instance when none is held, so the block below runs even when
    ' termination is the first call.
    WakeupExcel()
    If Not _excelInstance Is Nothing Then
      ' Closing all worbooks avoid the question to save the file. Much safer.
      CloseAllWorkbooks()
      _excelInstance.Quit()
      ReleaseComObject(_excelInstance)
      _excelInstance = Nothing
    End If
  End Sub

  Private Sub CloseAllWorkbooks()
    For Each ele In _excelInstance.Workbooks
      Dim xlsWb As Microsoft.Office.Interop.Excel.Workbook = TryCast(ele, Microsoft.Office.Interop.Excel.Workbook)
      If Not xlsWb Is Nothing Then xlsWb.Close()
    Next
  End Sub

  Private Shared Sub ReleaseComObject(excelInstance As Object)
    ' On vérifie que c'est bien un COM Object
    If System.Runtime.InteropServices.Marshal.IsComObject(excelInstance) Then
      ' On libère l'objet
      System.Runtime.InteropServices.Marshal.ReleaseComObject(excelInstance)
    End If
  End Sub

  Public Function AddEmptyWorksheet(worksheetName As String) As IAmAWorksheet Implements IWrapExcel.AddEmptyWorksheet
    Dim xlsWorksheet As Microsoft.Office.Interop.Excel.Worksheet
    GetCurrentExcelIfNotAlreadDone()

    Dim currentWorkbook = _excelInstance.ActiveWorkbook
    ' The requested name is made unique before the sheet is added.
    Dim name = BuildNumericWorksheetName(currentWorkbook, worksheetName)
    xlsWorksheet = AddWorksheet(currentWorkbook, name)

    ' Leaves Excel in manual calculation without screen updating, as ParalyzeExcel does.
    ' WakeupExcel or ReleaseExcel must follow to restore it.
    _excelInstance.Calculation = XlCalculation.xlCalculationManual
    _excelInstance.ScreenUpdating = False

    Return New Worksheet(xlsWorksheet)
  End Function

  Private Sub GetCurrentExcelIfNotAlreadDone()
    If _excelInstance Is Nothing Then UseCurrentOrDefaultExcelInstance()
  End Sub

  Private Shared Function BuildNumericWorksheetName(workbook As Microsoft.Office.Interop.Excel.Workbook, name As String) As String
    Dim newWorksheetName As String = name
    Dim numerator = 1
    Dim conflict = True
    ' Renew name until no conflict is discovered.
    While conflict
      conflict = False
      For Each ele In workbook.Worksheets
        ' The implicit cast expects every member of Worksheets to be a Worksheet.
        Dim sheet As Microsoft.Office.Interop.Excel.Worksheet = ele

        ' Same name (Excel ignores case), increase numerator and build another name.
        If String.Equals(sheet.Name, newWorksheetName, StringComparison.OrdinalIgnoreCase) Then
          numerator += 1
          ' Numbering starts at 2. With sheets "Data" and "Data (2)" and a requested name of
          ' "Data", the scans move from "Data" to "Data (2)" to "Data (3)". The outer loop repeats
          ' full scans until one finds no clash.
          newWorksheetName = String.Format("{0} ({1})", name, numerator)
          conflict = True
        End If
      Next
    End While
    Return newWorksheetName
  End Function

End Class
