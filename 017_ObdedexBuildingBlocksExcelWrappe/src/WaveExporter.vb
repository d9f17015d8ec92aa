''' <summary>
''' Exports wave samples as rows to a data sheet and charts them on a chart sheet. First the row
''' budget below the start cell is computed and surplus rows are cut. The chart's start and stop
''' sample indexes are then pulled back into the kept data, the rows are written, and the chart is
''' added. The chart sheet is activated before the row-limit exception is thrown, so a partial
''' export stays written and on screen.
''' </summary>
<CLSCompliant(False)>
Friend Class WaveExporter
    Inherits ExporterBase

    Public Sub ExportWave(dataWorksheet As IAmAWorksheet, chartWorksheet As IAmAWorksheet, cells As ICellCollection, startStop As Tuple(Of Integer, Integer),
                          startCell As CellAddress, chartTopPosition As Double)
        Dim availableRows = DetermineAvailableRows(dataWorksheet, startCell)

        ' Captured before truncation. Comparing it with the new count later decides both the index
        ' correction and the exception.
        Dim desiredSampleCount = cells.Count
        cells = TruncateWaveData(cells, availableRows)
        startStop = CorrectStartStopSampleIndex(startStop, desiredSampleCount, cells.Count)

        InsertByRangeAssignment(startCell, cells, dataWorksheet)
        ExcelChartCreator.AddChart(dataWorksheet, chartWorksheet, FindMaxColumnCount(cells), startStop, startCell, chartTopPosition)

        chartWorksheet.Activate()

        If cells.Count < desiredSampleCount Then
            Throw New TargetWorksheetRowLimitReachedException(String.Format("Cannot export all wave data. {0} of {1} exported!", cells.Count, desiredSampleCount))
        End If
    End Sub

    Private Shared Function DetermineAvailableRows(worksheet As IAmAWorksheet, ByVal startCell As CellAddress) As Integer
        Const startRowIncludedInWorksheet As Integer = 1
        ' Rows above the start row are unavailable. With 1,048,576 rows and start row 5, 1,048,572
        ' remain, and Max turns a start row past the end into 0.
        Dim rowIndexDifference As Integer = startCell.Item2 - startRowIncludedInWorksheet
        Return Math.Max(worksheet.GetRowCapacity - rowIndexDifference, 0)
    End Function

    Private Shared Function TruncateWaveData(waveCells As ICellCollection, availableRows As Integer) As ICellCollection
        Dim result As ICellCollection
        If waveCells.Count <= availableRows Then
            result = waveCells
        Else
            ' Take keeps the leading rows, so the earliest samples survive. A budget of zero
            ' produces an empty collection.
            Dim truncatedWaveData As List(Of ICollection(Of Object)) = waveCells.Take(availableRows).ToList
            Dim cells As New CellCollection
            cells.AddRange(truncatedWaveData)
            result = cells
        End If

        Return result
    End Function

    Private Shared Function CorrectStartStopSampleIndex(originalStartStopIndex As Tuple(Of Integer, Integer), originalSampleCount As Integer,
                                                        newSampleCount As Integer) As Tuple(Of Integer, Integer)
        Dim result As Tuple(Of Integer, Integer)
        If originalSampleCount = newSampleCount Then
            result = originalStartStopIndex
        Else
            Dim correctedStart = originalStartStopIndex.Item1
            Dim correctedStop = originalStartStopIndex.Item2

            ' A start index beyond the kept rows falls back to the first sample.
            If correctedStart >= newSampleCount Then
                correctedStart = 0
            End If

            ' The stop falls back to the last kept sample, which follows the three wave header
            ' rows. For example, with 100 rows cut to 60, stop 80 becomes 56.
            Const waveHeaderRows As Integer = 3
            Dim lastKeptSample = newSampleCount - waveHeaderRows - 1
            If correctedStop > lastKeptSample Then
                correctedStop = lastKeptSample
            End If

            result = New Tuple(Of Integer, Integer)(correctedStart, correctedStop)
        End If

        Return result
    End Function
End Class
