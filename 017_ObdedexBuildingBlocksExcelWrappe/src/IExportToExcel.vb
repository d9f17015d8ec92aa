' Contract for pushing tabular session data and measurement data into Excel, with CanExport
' reporting whether export is possible. Session export takes cells, per-column number formats and
' a start cell, in blocking, callback and Task forms. Measurement export has blocking and callback
' forms.
Imports System.Threading.Tasks

Public Interface IExportToExcel
    Function CanExport() As Boolean

    Sub ExportSession(cells As ICellCollection, columnFormats As IEnumerable(Of String), startCell As CellAddressComplete)

    Sub ExportSessionAsync(cells As ICellCollection, columnFormats As IEnumerable(Of String), callback As Action(Of Exception), startCell As CellAddressComplete)

    Function ExportSessionAsync(cells As ICellCollection, columnFormats As IEnumerable(Of String), startCell As CellAddressComplete, doNotSwitchToTargetSheet As Boolean) As Task

    Sub ExportMeasurement(measurementCells As MeasurementCells, startStop As CellAddress)

    Sub ExportMeasurementAsync(measurementCells As MeasurementCells, startStop As CellAddress, callback As Action(Of Exception))

End Interface
