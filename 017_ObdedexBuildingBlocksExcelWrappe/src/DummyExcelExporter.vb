''' <summary>
''' Stands in for an Excel exporter: instead of writing to Excel it records the cells and column
''' formats passed to the last export and raises ExportFinished. ThrowExceptionOnExport sets an
''' exception that the synchronous and task-based exports throw, so it must be called before the
''' export it should affect. The callback variant waits on the task-based export and hands that same
''' exception, or Nothing, to its callback. The constructor flag only decides what CanExport
''' returns, and measurement exports throw NotImplementedException.
''' </summary>
Public Class DummyExcelExporter
    Implements IExportToExcel

    Public Event ExportFinished As EventHandler
    Private _cells As ICellCollection
    Private _columnFormats As IEnumerable(Of String)
    Private _canExport As Boolean
    Private _exportException As Exception

    Public ReadOnly Property Cells As ICellCollection
        Get
            Return _cells
        End Get
    End Property

    Public ReadOnly Property ColumnFormats As IEnumerable(Of String)
        Get
            Return _columnFormats
        End Get
    End Property

    Public Sub New()
        ' With no argument, CanExport reports True.
        MyClass.New(True)
    End Sub

    Public Sub New(canExport As Boolean)
        _canExport = canExport
    End Sub

    Public Sub ThrowExceptionOnExport(ex As Exception)
        _exportException = ex
    End Sub

    Public Sub ExportSession(cells As ICellCollection, columnFormats As IEnumerable(Of String), startCell As CellAddressComplete) Implements IExportToExcel.ExportSession
        ' The configured exception is thrown before anything is recorded, so Cells and
        ' ColumnFormats keep the values from the previous call.
        If _exportException IsNot Nothing Then
            Throw _exportException
        End If

        _cells = cells
        _columnFormats = columnFormats

        RaiseEvent ExportFinished(Me, New EventArgs())
    End Sub

    Public Sub ExportSessionAsync(cells As ICellCollection, columnFormats As IEnumerable(Of String), callback As Action(Of Exception), startCell As CellAddressComplete) Implements IExportToExcel.ExportSessionAsync
        ' Waits for the task to finish without rethrowing its fault. The callback then runs with
        ' the configured exception.
        Task.WhenAny(ExportSessionAsync(cells, columnFormats, startCell, False)).Wait()
        ' The callback gets Nothing when no exception was configured, which signals success.
        callback(_exportException)
    End Sub

    Public Function ExportSessionAsync(cells As ICellCollection, columnFormats As IEnumerable(Of String), startCell As CellAddressComplete, doNotSwitchToTargetSheet As Boolean) As Task Implements IExportToExcel.ExportSessionAsync
        ' Unlike the synchronous export, this records the cells and formats before throwing, so
        ' they are visible even when the task faults.
        Return Task.Run(Sub()
                            _cells = cells
                            _columnFormats = columnFormats

                            If _exportException IsNot Nothing Then
                                Throw _exportException
                            End If

                            RaiseEvent ExportFinished(Me, New EventArgs())
                        End Sub)
    End Function

    Public Function CanExport() As Boolean Implements IExportToExcel.CanExport
        Return _canExport
    End Function

    ''' <summary>
    ''' Both measurement exports always throw NotImplementedException.
    ''' </summary>
    Public Sub ExportMeasurement(measurementCells As MeasurementCells, startStop As CellAddress) Implements IExportToExcel.ExportMeasurement
        Throw New NotImplementedException()
    End Sub

    Public Sub ExportMeasurementAsync(measurementCells As MeasurementCells, startStop As CellAddress, callback As Action(Of Exception)) Implements IExportToExcel.ExportMeasurementAsync
        Throw New NotImplementedException()
    End Sub
End Class
