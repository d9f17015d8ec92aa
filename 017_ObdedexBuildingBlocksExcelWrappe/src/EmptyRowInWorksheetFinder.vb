''' <summary>
''' Finds the number of the first wholly empty row of a worksheet through Excel interop. The
''' interface overload casts to the wrapper Worksheet and calls the typed overload, which unwraps
''' NativeWorksheet and turns any failure into EmptyRowFinderException. The search first tries rows
''' whose first-column cell in the used range is blank, keeping one only if the entire row is empty.
''' Failing that, a sheet with a single empty used cell yields row 1; otherwise the area below the
''' used range is scanned. Results of zero or less mean no row was found and end in an exception.
''' </summary>
Public Class EmptyRowInWorksheetFinder
    Implements IFindEmptyRowsInAWorksheet

    Public Function GetFirstEmptyRowNumber(ByVal worksheet As IAmAWorksheet) As Long Implements IFindEmptyRowsInAWorksheet.GetFirstEmptyRowNumber
        Try
            ' Any exception from the cast or from the typed overload is wrapped with the original
            ' kept as inner exception.
            Return GetFirstEmptyRowNumber(CType(worksheet, Worksheet))
        Catch t As Exception
            Throw New EmptyRowFinderException("Could not convert parameter 'worksheet'.", t)
        End Try
    End Function

    Public Function GetFirstEmptyRowNumber(ByVal worksheet As Worksheet) As Long Implements IFindEmptyRowsInAWorksheet.GetFirstEmptyRowNumber
        If worksheet Is Nothing Then
            Throw New ArgumentNullException("worksheet")
        End If

        Try
            Return GetFirstBlankRow(worksheet.NativeWorksheet)
        Catch expected As EmptyRowFinderException
            Throw
        Catch t As Exception
            Throw New EmptyRowFinderException("Could not find an empty row in worksheet.", t)
        End Try
    End Function

    Private Shared Function GetFirstBlankRow(ByVal worksheet As Microsoft.Office.Interop.Excel.Worksheet) As Long
        ' Starts at -2 to mean the first-column search did not run; any value of zero or less
        ' counts as not found.
        Dim emptyRowNumber As Long = -2
        Dim usedRange = worksheet.UsedRange

        ' Find("") checks whether the first column of the used range has a blank cell at all, so
        ' SpecialCells is only asked for blanks when some exist.
        If ThereIsAnEmptyCellInTheFirstColumn(usedRange) Then
            emptyRowNumber = GoThroughAllRowsWhereInTheFirstColumnIsAEmptyCell(worksheet)
        End If

        ' A blank first-column cell can sit in a row with data in other columns, so the first
        ' search may still end at -4.
        If emptyRowNumber <= 0L Then
            ' A used range of one cell whose value is empty means nothing has been written, so row
            ' 1 is free.
            If SheetIsAVirgin(worksheet) Then
                emptyRowNumber = 1
            Else
                Dim rangeAfterUsedRange As Microsoft.Office.Interop.Excel.Range = GetRangeAfterUsedRange(worksheet, usedRange)
                emptyRowNumber = GetFirstEmptyRowInRange(worksheet, rangeAfterUsedRange)
            End If
        End If

        If emptyRowNumber <= 0L Then
            Throw New EmptyRowFinderException(String.Format("Could not find an empty row. There are no blank rows available. ({0})", emptyRowNumber))
        End If
        Return emptyRowNumber
    End Function

    Private Shared Function GetRangeAfterUsedRange(ByVal worksheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal usedRange As Microsoft.Office.Interop.Excel.Range) As Microsoft.Office.Interop.Excel.Range
        Dim rows As Integer = worksheet.Cells.Rows.Count
        Dim columns As Integer = worksheet.Cells.Columns.Count
        ' For example, a used range starting at row 3 with 10 rows gives row 13, column 1 as the
        ' first cell below it.
        Dim firstCellBelowUsedRange = worksheet.Cells(usedRange.Row + usedRange.Rows.Count, 1)
        Dim lastCell = worksheet.Cells(rows, columns)
        Return worksheet.Range(firstCellBelowUsedRange, lastCell)
    End Function

    Private Shared Function ThereIsAnEmptyCellInTheFirstColumn(ByVal usedRange As Microsoft.Office.Interop.Excel.Range) As Boolean
        Return CType(usedRange.Columns(1), Microsoft.Office.Interop.Excel.Range).Find("", Type.Missing, Type.Missing, Type.Missing, Type.Missing, Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, Type.Missing, Type.Missing, Type.Missing) IsNot Nothing
    End Function

    Private Shared Function GoThroughAllRowsWhereInTheFirstColumnIsAEmptyCell(ByVal worksheet As Microsoft.Office.Interop.Excel.Worksheet) As Long
        Dim firstColumn = CType(worksheet.UsedRange.Columns(1), Microsoft.Office.Interop.Excel.Range).SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks, Type.Missing)
        Return GetFirstEmptyRowInRange(worksheet, firstColumn)
    End Function

    Private Shared Function GetFirstEmptyRowInRange(ByVal worksheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal range As Microsoft.Office.Interop.Excel.Range) As Long
        ' Stays -4 when no row in the range is fully empty.
        Dim emptyRowNumber As Long = -4

        ' Cells are visited in range order, so the first row found is the topmost match; below the
        ' used range the very first cell's row already qualifies.
        For Each currentRange As Microsoft.Office.Interop.Excel.Range In range
            ' CountA counts non-empty cells across the whole row, so zero means the row is blank
            ' in every column.
            If worksheet.Application.WorksheetFunction.CountA(currentRange.EntireRow) = 0 Then
                emptyRowNumber = currentRange.Row
                Exit For
            End If
        Next

        Return emptyRowNumber
    End Function

    Private Shared Function SheetIsAVirgin(ByVal worksheet As Microsoft.Office.Interop.Excel.Worksheet) As Boolean
        ' A1 is converted with CStr, and an empty cell counts as equal to the empty string under
        ' VB string comparison.
        Return worksheet.UsedRange.Rows.Count = 1 AndAlso
               worksheet.UsedRange.Columns.Count = 1 AndAlso
               CStr(CType(worksheet.Cells.Item(1, 1), Microsoft.Office.Interop.Excel.Range).Value) = ""
    End Function

End Class
