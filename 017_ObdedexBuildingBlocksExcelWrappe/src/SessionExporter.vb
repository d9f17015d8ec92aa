' Writes a session's cell rows into a worksheet. First each column format is applied to the column
' block the rows will occupy. Then the rows are inserted through the base exporter's range
' assignment, and finally the sheet is activated unless the caller opts out. A worksheet of
' Nothing makes the export a silent no-op.
Imports Microsoft.Office.Interop.Excel

Friend Class SessionExporter
    Inherits ExporterBase

    Public Sub ExportSession(worksheet As IAmAWorksheet, ByVal startCell As CellAddress, cells As ICellCollection, columnFormats As IEnumerable(Of String))
        ExportSession(worksheet, startCell, cells, columnFormats, False)
    End Sub

    Public Sub ExportSession(worksheet As IAmAWorksheet, ByVal startCell As CellAddress, cells As ICellCollection, columnFormats As IEnumerable(Of String), doNotSwitchToTargetSheet As Boolean)
        If worksheet IsNot Nothing Then
            FormatColumns(columnFormats, startCell, cells.Count, worksheet)

            InsertByRangeAssignment(startCell, cells, worksheet)

            If doNotSwitchToTargetSheet = False Then
                worksheet.Activate()
            End If
        End If
    End Sub

    Private Shared Sub FormatColumns(columnFormats As IEnumerable(Of String), startCell As CellAddress, maxRowCount As Integer, worksheet As IAmAWorksheet)
        For i As Integer = 0 To columnFormats.Count - 1
            ' Format i lands on start column + i over cells.Count rows. For example, a start at
            ' column 2, row 5 with 10 rows puts format 1 on column 3, rows 5 to 14.
            Dim column = startCell.Item1 + i
            Dim startRow = startCell.Item2
            Dim targetStartCell = ExcelAddressTranslator.Translate(column, startRow)
            Dim targetEndCell = ExcelAddressTranslator.Translate(column, startRow + maxRowCount - 1)
            Dim range As IAmARange = worksheet.GetRange(targetStartCell, targetEndCell)
            SetNumberFormat(columnFormats(i), range)
        Next
    End Sub

    Private Shared Sub SetNumberFormat(columnFormat As String, range As IAmARange)
        ' The native range is reached only through the concrete Range wrapper, so any other
        ' IAmARange implementation is left unformatted.
        Dim xlRange = TryCast(range, Range)
        If xlRange Is Nothing Then
            Exit Sub
        End If

        xlRange.NativeRange.NumberFormat = columnFormat
    End Sub
End Class
