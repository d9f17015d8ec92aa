' Writes a profile table to a worksheet, then formats it through the native Excel range. The first
' row becomes a bold header, and each group, a row with a value in its first column plus the
' following rows whose first column is Nothing, is merged in that column and boxed with a thin
' border across the table's full width. Ranges that are not the wrapper's Range class are left
' unformatted.
Imports System.Reflection
Imports [ME] = Microsoft.Office.Interop.Excel

<CLSCompliant(False)>
Friend Class MeasurementProfileExporter
    Inherits ExporterBase

    Public Sub New()
    End Sub

    Public Sub ExportProfile(ByVal worksheet As IAmAWorksheet, cells As ICellCollection, startCell As CellAddress)
        ' Values are written first; every later step only formats cells already on the sheet.
        InsertByRangeAssignment(startCell, cells, worksheet)

        ' The widest row sets how far the header and borders reach, e.g. start column 2 with 5
        ' columns spans columns 2 to 6.
        Dim maxColumnCount As Integer = FindMaxColumnCount(cells)
        FormatColumnHeader(GetRange(startCell, New CellAddress(startCell.Item1 + maxColumnCount - 1, startCell.Item2), worksheet))

        ' Counts rows with an empty first column since the current group began.
        Dim lastRowSum As Integer = 0
        ' Starts at 2 because row 0 is the header and row 1 is taken as the first group's start;
        ' with two rows or fewer nothing is merged or bordered.
        For rowIndex As Integer = 2 To cells.Count - 1
            ' Example: rows header, A, Nothing, Nothing, B; at rowIndex 4 lastRowSum is 2, so the
            ' group spans offsets 1 to 3.
            Dim mergeFromY As Integer = startCell.Item2 + rowIndex - 1 - lastRowSum
            Dim mergeToY As Integer = startCell.Item2 + rowIndex - 1
            ' When the last row continues the final group, the range is extended to include it.
            If IsLastRow(cells, rowIndex) AndAlso cells(rowIndex)(0) Is Nothing Then mergeToY += 1
            If cells(rowIndex)(0) IsNot Nothing Or IsLastRow(cells, rowIndex) Then
                MergeCells(GetRange(New CellAddress(startCell.Item1, mergeFromY), New CellAddress(startCell.Item1, mergeToY), worksheet))
                AddBorder(GetRange(New CellAddress(startCell.Item1, mergeFromY), New CellAddress(startCell.Item1 + maxColumnCount - 1, mergeToY), worksheet))
                ' A value in the last row starts a one-row group that no later iteration closes,
                ' so it gets its own border here and is not merged.
                If IsLastRow(cells, rowIndex) AndAlso cells(rowIndex)(0) IsNot Nothing Then AddBorder(GetRange(New CellAddress(startCell.Item1, mergeToY + 1), New CellAddress(startCell.Item1 + maxColumnCount - 1, mergeToY + 1), worksheet))
                lastRowSum = 0
            Else
                lastRowSum += 1
            End If
        Next
    End Sub

    Private Shared Function IsLastRow(ByVal cells As IEnumerable(Of IEnumerable(Of Object)), rowIndex As Integer) As Boolean
        Return rowIndex = cells.Count - 1
    End Function

    Private Shared Function GetRange(ByVal startCell As CellAddress, ByVal endCell As CellAddress, worksheet As IAmAWorksheet) As IAmARange
        Return worksheet.GetRange(startCell, endCell)
    End Function

    Private Shared Sub FormatColumnHeader(ByVal range As IAmARange)
        ' Formatting needs the native range, so it only works on the wrapper's Range; other
        ' IAmARange implementations pass through untouched.
        Dim xlRange As Range = TryCast(range, Range)
        If xlRange IsNot Nothing Then xlRange.NativeRange.Font.Bold = True
    End Sub

    Private Shared Sub AddBorder(ByVal range As IAmARange)
        Dim xlRange As Range = TryCast(range, Range)
        ' Missing.Value leaves the optional line style and color arguments at Excel's defaults.
        If xlRange IsNot Nothing Then xlRange.NativeRange.BorderAround(Missing.Value, [ME].XlBorderWeight.xlThin, [ME].XlColorIndex.xlColorIndexAutomatic, Missing.Value)
    End Sub

    Private Shared Sub MergeCells(ByVal range As IAmARange)
        Dim xlRange As Range = TryCast(range, Range)
        If xlRange IsNot Nothing Then
            ' Excel keeps only the top-left value of a merge, which is the group's label, since
            ' the other rows in the group are Nothing in this column.
            xlRange.NativeRange.Merge(Missing.Value)
            xlRange.NativeRange.HorizontalAlignment = [ME].XlHAlign.xlHAlignCenter
            xlRange.NativeRange.VerticalAlignment = [ME].XlHAlign.xlHAlignCenter
        End If
    End Sub
End Class
