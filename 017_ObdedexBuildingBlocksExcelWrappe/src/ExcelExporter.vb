''' <summary>
''' Exports CU-Pie data to Excel through an IWrapExcel instance, either as a session written into a
''' chosen or the active sheet, or as a measurement spread over two newly added sheets. Every export
''' attaches to Excel with UseCurrentOrDefaultExcelInstance and turns interactivity off. It then
''' writes through the session, raw-result, profile and wave exporters and calls ReleaseExcel
''' afterwards. A row-limit exception during a measurement export releases Excel and still reaches
''' the caller. A wrapper exception during a session export is logged and rethrown without
''' terminating Excel, while any other failure is logged and terminates the Excel instance. The
''' async overloads run the same code on a thread-pool task, reporting failures either through a
''' callback or through the returned Task.
''' </summary>
Public Class ExcelExporter
    Implements IExportToExcel

    Private Shared ReadOnly Log As LogWrapper.Logger = New LogWrapper.Logger("Obdedex.BuildingBlocks.ExcelWrapper.ExcelExporter")
    Private ReadOnly _excel As IWrapExcel

    Public Sub New(excel As IWrapExcel)
        _excel = excel
    End Sub

    ''' <summary>
    ''' Logs the result on each call before returning it.
    ''' </summary>
    Public Function CanExport() As Boolean Implements IExportToExcel.CanExport
        Dim isInstalled As Boolean = _excel.GetExcelIsInstalled()

        Log.Info("Is Excel installed: " & isInstalled.ToString())

        Return isInstalled
    End Function

    ''' <summary>
    ''' The caller never sees an exception here: the callback runs on the pool thread in Finally,
    ''' receiving Nothing on success or the caught exception on failure.
    ''' </summary>
    Public Sub ExportSessionAsync(cells As ICellCollection, columnFormats As IEnumerable(Of String), callback As Action(Of Exception), startCell As CellAddressComplete) Implements IExportToExcel.ExportSessionAsync
        Task.Run(
            Sub()
                Dim exception As Exception = Nothing
                Try
                    ExportSession(cells, columnFormats, startCell)

                Catch ex As Exception
                    exception = ex
                Finally
                    callback.Invoke(exception)
                End Try
            End Sub
        )
    End Sub

    ''' <summary>
    ''' Failures surface as a faulted Task; this overload calls the private ExportSession directly,
    ''' so the public null check on startCell is not applied.
    ''' </summary>
    Public Function ExportSessionAsync(cells As ICellCollection, columnFormats As IEnumerable(Of String), startCell As CellAddressComplete, doNotSwitchToTargetSheet As Boolean) As Task Implements IExportToExcel.ExportSessionAsync
        Return Task.Run(
            Sub()
                ExportSession(cells, columnFormats, startCell, doNotSwitchToTargetSheet)
            End Sub
        )
    End Function

    Public Sub ExportSession(cells As ICellCollection, columnFormats As IEnumerable(Of String), startCell As CellAddressComplete) Implements IExportToExcel.ExportSession
        ' Checked before any Excel call, so a missing start cell fails without attaching to or
        ' terminating Excel.
        If startCell Is Nothing Then
            Throw New ArgumentNullException("startCell")
        End If

        ' Call this with default parameter as doNotSwitchToTargetSheet is hidden
        ExportSession(cells, columnFormats, startCell, False)
    End Sub

    ''' <summary>
    ''' Order: attach to Excel, validate an explicitly chosen sheet, turn interactivity off, resolve
    ''' the sheet, then ParalyzeExcel around the write and ReleaseExcel after it.
    ''' </summary>
    Private Sub ExportSession(cells As ICellCollection, columnFormats As IEnumerable(Of String), startCell As CellAddressComplete, doNotSwitchToTargetSheet As Boolean)
        Try
            _excel.UseCurrentOrDefaultExcelInstance()

            If startCell.Worksheet IsNot Nothing Then
                ThrowExceptionIfWorksheetIsNoLongerAvailable(startCell.Worksheet)
            End If

            _excel.SwitchOfInteractivity()

            Dim worksheet = GetWorksheet(startCell)

            _excel.ParalyzeExcel()
            Dim sessionExporter As New SessionExporter()
            sessionExporter.ExportSession(worksheet, startCell.CellAddress, cells, columnFormats, doNotSwitchToTargetSheet)
            _excel.ReleaseExcel()

        Catch ex As ExcelWrapperException
            ' ExcelWrapperException is logged and rethrown without TerminateExcel; every other
            ' exception also terminates the Excel instance before it is rethrown.
            Log.Warn("Session export failed!", ex)
            Throw
        Catch ex As Exception
            Log.Warn("Session export failed!", ex)
            _excel.TerminateExcel()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Availability is tested first, so a sheet whose workbook has closed is reported as
    ''' unavailable before its protection state is queried.
    ''' </summary>
    Private Sub ThrowExceptionIfWorksheetIsNoLongerAvailable(targetWorksheet As IAmAWorksheet)
        If Not WorksheetIsAvailable(targetWorksheet) Then
            Throw New TargetWorksheetNotAvailableException("Could not find the target worksheet any more. Maybe workbook was closed or it was deleted.")
        End If

        If WorksheetIsProtected(targetWorksheet) Then
            Throw New TargetWorksheetIsProtectedException("Could not export to protected worksheet. Please make sure to select an unprotected worksheet.")
        End If
    End Sub

    ''' <summary>
    ''' Compares the target with every sheet of every open workbook via the wrapper's Equals and
    ''' returns on the first match.
    ''' </summary>
    Private Function WorksheetIsAvailable(targetWorksheet As IAmAWorksheet) As Boolean
        'Check all workbooks and their worksheets for the one stored in Cell
        For Each workbook In _excel.GetAllWorkbooks()
            For Each worksheet In workbook.Worksheets
                If worksheet.Equals(targetWorksheet) Then
                    Return True
                End If
            Next
        Next

        ' Could not find worksheet anywhere, either workbook is closed / deleted
        Return False
    End Function

    Private Shared Function WorksheetIsProtected(targetWorksheet As IAmAWorksheet) As Boolean
        Return targetWorksheet.IsProtected()
    End Function

    ''' <summary>
    ''' A start cell without a sheet means the export targets the active sheet of the active
    ''' workbook.
    ''' </summary>
    Private Function GetWorksheet(startCell As CellAddressComplete) As IAmAWorksheet
        If startCell.Worksheet Is Nothing Then
            Return _excel.GetActiveBookAndSheet().Item2
        End If

        Return startCell.Worksheet
    End Function

    ''' <summary>
    ''' Same callback contract as the session overload: the callback always runs, with Nothing or
    ''' the exception.
    ''' </summary>
    Public Sub ExportMeasurementAsync(measurementCells As MeasurementCells, startStop As CellAddress, callback As Action(Of Exception)) Implements IExportToExcel.ExportMeasurementAsync
        Task.Run(
            Sub()
                Dim exception As Exception = Nothing
                Try
                    ExportMeasurement(measurementCells, startStop)

                Catch ex As Exception
                    exception = ex
                Finally
                    callback.Invoke(exception)
                End Try
            End Sub
        )
    End Sub

    ''' <summary>
    ''' Adds two sheets named from the number in the measurement header, e.g. "AG Measurement 12"
    ''' and "AG Raw Results 12", then fills both.
    ''' </summary>
    Public Sub ExportMeasurement(measurementCells As MeasurementCells, startStop As CellAddress) Implements IExportToExcel.ExportMeasurement
        If (measurementCells Is Nothing) Then
            Throw New ArgumentNullException("measurementCells")
        End If

        Try
            _excel.UseCurrentOrDefaultExcelInstance()

            Dim measurementIndex = GetMeasurementIndex(measurementCells.HeaderCells)
            ' Both sheets are added before interactivity is switched off, and GetMeasurementIndex
            ' throws before any sheet is added if no header cell mentions "Measurement".
            Dim measurementWorksheet = AddMeasurementWorksheet("AG Measurement", measurementIndex)
            Dim rawResultsWorksheet = AddRawResultsWorksheet("AG Raw Results", measurementIndex)

            _excel.SwitchOfInteractivity()
            ExportToWorksheets(measurementCells, startStop, 15.0R, measurementWorksheet, rawResultsWorksheet)
            _excel.ReleaseExcel()

        Catch ex As TargetWorksheetRowLimitReachedException
            ' A row-limit exception is treated as partial output: Excel is released rather than
            ' terminated, and the exception is rethrown unlogged.
            _excel.ReleaseExcel()
            Throw
        Catch ex As Exception
            Log.Warn("Measurement export failed!", ex)
            _excel.TerminateExcel()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Measurement sheet: header block at B1, one blank row, then the profile. Raw sheet: header at
    ''' A1, then labelled wave header and sample data blocks, with the result blocks to the right of
    ''' the wave data.
    ''' </summary>
    Private Shared Sub ExportToWorksheets(measurementCells As MeasurementCells, startStop As CellAddress, defaultExcelCellHeight As Double, measurementWorksheet As IAmAWorksheet, rawResultsWorksheet As IAmAWorksheet)
        Dim postProcessingException As Exception = Nothing
        Dim startColumn = 2
        Dim measurementStartRow = 1

        ' Content starts in column B, so column A is narrowed to a margin.
        CType(CType(measurementWorksheet, Worksheet).NativeWorksheet.Columns("A:A"), Microsoft.Office.Interop.Excel.Range).ColumnWidth = 2.86

        ' Export Measurement
        Dim measurementRawResultsExporter = New MeasurementRawResultsExporter()
        Dim measurementProfileExporter = New MeasurementProfileExporter()

        ' measurement // header
        measurementRawResultsExporter.ExportRawResults(measurementWorksheet, measurementCells.HeaderCells, New CellAddress(startColumn, measurementStartRow))
        measurementStartRow += measurementCells.HeaderCells.Count

        ' measurement // profile
        AddEmptyRow(measurementStartRow)
        measurementProfileExporter.ExportProfile(measurementWorksheet, measurementCells.ProfileCells, New CellAddress(startColumn, measurementStartRow))
        measurementStartRow += measurementCells.ProfileCells.Count

        ' Export Raw Results
        Dim rawStartColumn = 1
        Dim rawStartRow = 1

        ' raw results // "Wave Results" label
        measurementRawResultsExporter.ExportRawResults(rawResultsWorksheet, measurementCells.HeaderCells, New CellAddress(rawStartColumn, rawStartRow))
        rawStartRow += measurementCells.HeaderCells.Count
        AddEmptyRow(rawStartRow)
        measurementRawResultsExporter.ExportLabel(rawResultsWorksheet, "Wave Results", New CellAddress(rawStartColumn, rawStartRow))
        ' next:
        rawStartRow += 1

        ' raw results // "Wave Header"
        AddEmptyRow(rawStartRow)
        measurementRawResultsExporter.ExportLabel(rawResultsWorksheet, "Wave Header", New CellAddress(rawStartColumn, rawStartRow))
        ' next:
        rawStartRow += 1
        measurementRawResultsExporter.ExportRawResults(rawResultsWorksheet, measurementCells.WaveHeaderCells, New CellAddress(rawStartColumn, rawStartRow))
        rawStartRow += measurementCells.WaveHeaderCells.Count

        ' raw results // "Sample Data"
        AddEmptyRow(rawStartRow)
        measurementRawResultsExporter.ExportLabel(rawResultsWorksheet, "Sample Data", New CellAddress(rawStartColumn, rawStartRow))
        ' next:
        rawStartRow += 1

        ' raw results // wave cells
        Dim waveExporter = New WaveExporter
        Try
            ' The last argument is a vertical offset in points, 15 per row already used: 4 header
            ' and 10 profile rows leave measurementStartRow at 16, giving 240.
            waveExporter.ExportWave(rawResultsWorksheet, measurementWorksheet, measurementCells.WaveCells, startStop, New CellAddress(rawStartColumn, rawStartRow), defaultExcelCellHeight * measurementStartRow)
        Catch ex As TargetWorksheetRowLimitReachedException
            ' The row-limit exception is held back so the result blocks below are still written;
            ' it is rethrown at the end.
            postProcessingException = ex
        End Try

        ' raw results // measurement basic cells // "Measurement Results" label
        rawStartColumn = (If(measurementCells.WaveCells.FirstOrDefault()?.Count, 0)) + 1
        ' After the blank row this lands on the same row as the "Wave Results" label: with 4
        ' header rows both are on row 6.
        rawStartRow = 1 + measurementCells.HeaderCells.Count
        AddEmptyRow(rawStartRow)
        measurementRawResultsExporter.ExportLabel(rawResultsWorksheet, "Measurement Results", New CellAddress(rawStartColumn, rawStartRow))
        ' next:
        rawStartRow += 1

        ' raw results // measurement basic cells // "Basic Results" label
        AddEmptyRow(rawStartRow)
        measurementRawResultsExporter.ExportLabel(rawResultsWorksheet, "Basic Results", New CellAddress(rawStartColumn, rawStartRow))
        ' next:
        rawStartRow += 1

        ' raw results // measurement basic cells
        measurementRawResultsExporter.ExportRawResults(rawResultsWorksheet, measurementCells.MeasurementBasicCells, New CellAddress(rawStartColumn, rawStartRow))
        rawStartRow += measurementCells.MeasurementBasicCells.Count

        ' raw results // measurement all results cells // "All Results" label
        AddEmptyRow(rawStartRow)
        measurementRawResultsExporter.ExportLabel(rawResultsWorksheet, "All Results", New CellAddress(rawStartColumn, rawStartRow))
        ' next:
        rawStartRow += 1

        ' raw results // measurement all results cells
        measurementRawResultsExporter.ExportRawResults(rawResultsWorksheet, measurementCells.MeasurementResultsCells, New CellAddress(rawStartColumn, rawStartRow))

        If postProcessingException IsNot Nothing Then
            Throw postProcessingException
        End If
    End Sub

    Private Function AddRawResultsWorksheet(rawResultsSheetPrefix As String, measurementIndex As Integer) As IAmAWorksheet
        Dim sheetName = $"{rawResultsSheetPrefix} {measurementIndex}"

        Return _excel.AddEmptyWorksheet(sheetName)
    End Function

    Private Function AddMeasurementWorksheet(measurementSheetPrefix As String, measurementIndex As Integer) As IAmAWorksheet
        Dim sheetName = $"{measurementSheetPrefix} {measurementIndex}"

        Return _excel.AddEmptyWorksheet(sheetName)
    End Function

    ''' <summary>
    ''' Takes the first header cell containing "Measurement" and keeps only its digits: "Measurement
    ''' 12" gives 12, "Measurement 3 of 5" gives 35; First throws if no cell matches and Parse
    ''' throws if no digits remain.
    ''' </summary>
    Private Shared Function GetMeasurementIndex(headerCells As ICellCollection) As Integer
        Dim measurementName = (From row In headerCells, column In row
                               Where CStr(column).Contains("Measurement")
                               Select CStr(column)).First()

        ' Invariant culture keeps the digit-only parse independent of the thread culture.
        Return Integer.Parse(Text.RegularExpressions.Regex.Replace(measurementName, "[^\d]", ""), Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Advances the row index by one, leaving a blank row before the next block.
    ''' </summary>
    Private Shared Sub AddEmptyRow(ByRef rowIndex As Integer)
        rowIndex += 1
    End Sub
End Class
