' Disposable contract for driving an Excel application. It groups instance lifecycle calls (use
' current or default, release, terminate, and the interactivity switches) with queries for
' installation, all workbooks, the active book and sheet, and the selected cell, and it can add an
' empty worksheet.
Imports System.Collections.Generic

Public Interface IWrapExcel
    Inherits IDisposable

#Region "Public Methods"
    Sub ParalyzeExcel()

    Sub ReleaseExcel()

    Sub SwitchOfInteractivity()

    Sub TerminateExcel()

    Sub UseCurrentOrDefaultExcelInstance()

    Sub WakeupExcel()

    Function AddEmptyWorksheet(worksheetName As String) As IAmAWorksheet

    Function GetExcelIsInstalled() As Boolean

    Function GetActiveBookAndSheet() As Tuple(Of IAmAWorkbook, IAmAWorksheet)

    Function GetCurrentSelectedCell() As String

    Function GetAllWorkbooks() As IReadOnlyCollection(Of IAmAWorkbook)
#End Region
End Interface
