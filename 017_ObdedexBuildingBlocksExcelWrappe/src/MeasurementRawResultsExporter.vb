''' <summary>
''' Writes raw measurement results unformatted from a given start cell, and writes a single label by
''' first wrapping it as a one-row, one-column cell collection.
''' </summary>
<CLSCompliant(False)>
Friend Class MeasurementRawResultsExporter
    Inherits ExporterBase

    Public Sub New()
    End Sub

    Public Sub ExportRawResults(ByVal worksheet As IAmAWorksheet, cells As ICellCollection, startCell As CellAddress)
        InsertByRangeAssignment(startCell, cells, worksheet)
    End Sub

    Public Sub ExportLabel(ByVal worksheet As IAmAWorksheet, label As String, startcell As CellAddress)
        Dim cellsWithLabel As New CellCollection
        cellsWithLabel.Add(New List(Of Object) From {label})
        InsertByRangeAssignment(startcell, cellsWithLabel, worksheet)
    End Sub
End Class
