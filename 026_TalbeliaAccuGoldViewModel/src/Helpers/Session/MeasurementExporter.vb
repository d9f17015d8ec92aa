' Exports a single measurement to a new or already running Excel instance. It first checks that
' Excel can export, shows a wait cursor, and moves the work to a background task. That task
' collects the wave items and works out the trigger start/stop sample window. It then builds six
' cell tables with the converters and passes them to the exporter's async export. Every outcome,
' whether the exporter's callback or an exception caught locally, ends in
' WaveExportToExcelFinished. That method stops the shared stopwatch, records telemetry and, on the
' UI thread, hides the wait cursor and shows a success, limit or failure toast.
Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight.Threading
Imports Obdedex.BuildingBlocks.ExcelWrapper
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Helpers.Session.ExcelExport
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Devices.AccuGold
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Helpers.Session
    Public Class MeasurementExporter
        Implements IExportAMeasurementToExcel

        Private Shared ReadOnly Log As Logger = New Logger()
        ''' <summary>
        ''' Measures one export: it is restarted when the background work begins and stopped in
        ''' WaveExportToExcelFinished, so both the log line and the telemetry duration cover the
        ''' async export as well.
        ''' </summary>
        Private _stopWatch As Stopwatch


        Public Sub New()
            ' Writes shared format entries (a scale factor and a prefix) on
            ' MeasurementWavesToTableConverter for volt and gray-per-second waves; this happens
            ' each time an exporter is constructed and affects every later wave conversion.
            MeasurementWavesToTableConverter.FormatUnit(StandardUnits.Volt) = New Tuple(Of Double, String)(0.001, "k")
            MeasurementWavesToTableConverter.FormatUnit(StandardUnits.GrayPerSecond) = New Tuple(Of Double, String)(1000, "m")
            _stopWatch = New Stopwatch()

        End Sub

        Public Sub ExportToNewExcel(measurement As SingleMeasurement, profile As ViewingProfile) Implements IExportAMeasurementToExcel.ExportToNewExcel
            Using excelInstance As Excel = New Excel(New NewExcelInstanceFactory(""))
                ExportMeasurement(measurement, New ExcelExporter(excelInstance), profile)

            End Using
        End Sub
        Public Sub ExportToRunningExcel(measurement As SingleMeasurement, profile As ViewingProfile) Implements IExportAMeasurementToExcel.ExportToRunningExcel
            Using excelInstance As Excel = New Excel(New RunningExcelInstanceFactory())
                ExportMeasurement(measurement, New ExcelExporter(excelInstance), profile)

            End Using
        End Sub

        ''' <summary>
        ''' When the exporter cannot export, only a warning toast that needs user confirmation is
        ''' shown. Otherwise the wait cursor goes up and the export runs on the thread pool, so this
        ''' method returns before the export finishes.
        ''' </summary>
        Private Sub ExportMeasurement(measurement As SingleMeasurement, exporter As IExportToExcel, profile As ViewingProfile)
            If exporter.CanExport() Then

                Messenger.Default.Send(New ShowWaitCursorMessage())

                Task.Run(Sub() TryToExportMeasurement(measurement, exporter, profile))
            Else
                Dim toast = New ToastWarning(ViewModelResources.Toast_Export_ExcelNotInstalled_Title, ToastClosingMode.WithUserConfirmation())
                Messenger.Default.Send(New ShowToastMessage(toast))

            End If

        End Sub

        Private Sub TryToExportMeasurement(measurement As SingleMeasurement, exporter As IExportToExcel, profile As ViewingProfile)
            Try
                ' Restarted here rather than started, so a reused exporter instance measures only
                ' the current export.
                _stopWatch.Restart()
                ' The wave items, their longest sample count and the trigger window are worked out
                ' first, because both the wave header table and the exporter's address argument
                ' depend on them.
                Dim waveItems = GetWaveItems(measurement.MeasurementItemCollection.Items)
                Dim waveSampleCount = GetMaxSampleCount(waveItems)
                Dim startStopSampleIndex As CellAddress = GetStartStopSampleIndex(measurement, waveItems, waveSampleCount)


                Dim headerCells = MeasurementHeaderToTableConverter.Convert(measurement)
                Dim measurementCells = MeasurementToTableConverter.ConvertProfile(measurement, profile)
                Dim basicValues = MeasurementToTableConverter.ConvertBasic(measurement)
                Dim allValues = MeasurementToTableConverter.ConvertAll(measurement)
                Dim waveResultsHeaderCells = WaveResultsHeaderToTableConverter.Convert(startStopSampleIndex, waveSampleCount, measurement)
                Dim waveMeasurements = MeasurementWavesToTableConverter.Convert(waveItems)
                Dim cells = New MeasurementCells(headerCells, measurementCells, basicValues, allValues, waveResultsHeaderCells, waveMeasurements)
                ' The exporter calls WaveExportToExcelFinished when it is done; this method does
                ' not wait for it.
                exporter.ExportMeasurementAsync(cells, startStopSampleIndex, AddressOf WaveExportToExcelFinished)
            Catch ex As Exception
                ' Any failure during preparation goes through the same completion path, so the
                ' wait cursor is always hidden and a failure toast is shown.
                WaveExportToExcelFinished(ex)

            End Try

        End Sub

        ''' <summary>
        ''' Example: duration 2 s, sample interval 0.001 s and pre-signal 0.5 s give a main window
        ''' of 500..2500. The margin is 2*0.1/0.001 = 200, which widens the window to 300..2700 for
        ''' a non-virtual measurement; the end is then capped at maxSampleCount.
        ''' </summary>
        Private Shared Function GetStartStopSampleIndex(measurement As SingleMeasurement, waveItems As IEnumerable(Of MeasurementItem), maxSampleCount As Integer) As CellAddress
            Dim duration As Double = GetDuration(measurement)
            Dim sampleInterval As Double = GetSampleInterval(waveItems)
            Dim preMainSignalDuration As Double = GetPreMainSignalDuration(waveItems, measurement)

            Dim startStopSampleIndex = GetMainSignalStartStopSampleIndex(duration, sampleInterval, preMainSignalDuration)

            ' The margin is 10% of the duration, converted to samples; assigning to Integer rounds
            ' the Double.
            Dim nonMainSignalInterval As Integer = duration * 0.1 / sampleInterval
            startStopSampleIndex = IncludeNonMainSingalInterval(measurement, maxSampleCount, startStopSampleIndex, nonMainSignalInterval)
            Return startStopSampleIndex
        End Function

        ''' <summary>
        ''' Virtual measurements keep the exact main-signal window. For other measurements the
        ''' window is widened on both sides and clamped to the range 0..maxSampleCount.
        ''' </summary>
        Private Shared Function IncludeNonMainSingalInterval(measurement As SingleMeasurement, maxSampleCount As Integer, startStopSampleIndex As CellAddress, nonMainSignalInterval As Double) As CellAddress
            If IsVirtualMeasurement(measurement) = False Then
                Dim newStart = startStopSampleIndex.Item1 - nonMainSignalInterval
                Dim newEnd = startStopSampleIndex.Item2 + nonMainSignalInterval
                newStart = If(newStart > 0, newStart, 0)
                newEnd = If(newEnd < maxSampleCount, newEnd, maxSampleCount)

                startStopSampleIndex = New CellAddress(newStart, newEnd)
            End If
            Return startStopSampleIndex
        End Function

        ''' <summary>
        ''' Returns the longest wave's sample count, or 0 when there are no wave items. The cast is
        ''' safe for items from GetWaveItems, which keeps only results of type ValueOfWave.
        ''' </summary>
        Private Shared Function GetMaxSampleCount(waveItems As IEnumerable(Of MeasurementItem)) As Integer
            Dim sampleCount = 0
            For Each item As MeasurementItem In waveItems
                Dim waveSampleCount = CType(item.Result, ValueOfWave).AlteredWave.Wave.Count
                If sampleCount < waveSampleCount Then
                    sampleCount = waveSampleCount
                End If
            Next

            Return sampleCount
        End Function

        ''' <summary>
        ''' Only the first wave's interval is used, so all waves are assumed to share it; with no
        ''' waves it defaults to 1, which keeps the later divisions defined.
        ''' </summary>
        Private Shared Function GetSampleInterval(waveItems As IEnumerable(Of MeasurementItem)) As Double
            Dim sampleInterval As Double = 1

            If waveItems.Count > 0 Then
                sampleInterval = CType(waveItems.First().Result, ValueOfWave).AlteredWave.SampleInterval
            End If

            Return sampleInterval
        End Function


        ''' <summary>
        ''' The first wave's start time is taken as an absolute value, so a start before the trigger
        ''' (for example -0.5 s) counts as 0.5 s of samples before the main signal. Virtual
        ''' measurements add their extraction start time on top.
        ''' </summary>
        Private Shared Function GetPreMainSignalDuration(waveItems As IEnumerable(Of MeasurementItem), measurement As SingleMeasurement) As Double
            Dim duration As Double = 0
            If waveItems.Count > 0 Then
                duration = Math.Abs(CType(waveItems.First().Result, ValueOfWave).AlteredWave.StartTime)
                If IsVirtualMeasurement(measurement) Then
                    duration += GetVirtualMeasurementStartTime(measurement)
                End If
            End If

            Return duration
        End Function

        ''' <summary>
        ''' Returns False when the flag item is missing; otherwise it returns the first flag item's
        ''' data.
        ''' </summary>
        Private Shared Function IsVirtualMeasurement(measurement As SingleMeasurement) As Boolean
            Dim isVirtualFlag As Boolean = False

            If measurement.MeasurementItemCollection.ItemTypes.Contains(StandardItemTypes.VirtualMeasurementFlag) Then
                isVirtualFlag = measurement.MeasurementItemCollection.Items(StandardItemTypes.VirtualMeasurementFlag).First().Result.Data

            End If

            Return isVirtualFlag
        End Function


        ''' <summary>
        ''' Returns 0 when the measurement has no extraction start time item.
        ''' </summary>
        Private Shared Function GetVirtualMeasurementStartTime(Measurement As SingleMeasurement) As Double
            Dim startTime As Double = 0

            If Measurement.MeasurementItemCollection.Contains(StandardItemTypes.VirtualMeasurementExtractionStartTime) Then
                startTime = Measurement.MeasurementItemCollection.Items(StandardItemTypes.VirtualMeasurementExtractionStartTime).First().Result.Data
            End If

            Return startTime
        End Function

        Private Shared Function GetWaveItems(items As IEnumerable(Of MeasurementItem)) As IEnumerable(Of MeasurementItem)
            Dim waveItems As List(Of MeasurementItem) = New List(Of MeasurementItem)

            For Each item As MeasurementItem In items
                If IsWaveItem(item) Then
                    waveItems.Add(item)
                End If
            Next
            Return waveItems
        End Function

        ''' <summary>
        ''' An item counts as a wave only if its category is Wave and its result is exactly
        ''' ValueOfWave; results of a subclass are excluded.
        ''' </summary>
        Private Shared Function IsWaveItem(item As MeasurementItem) As Boolean

            Return item.IdentifierTriple.ItemType.Category.Id = StandardItemTypeCategories.Wave.Id _
       AndAlso item.Result.GetType() Is GetType(ValueOfWave)
        End Function


        ''' <summary>
        ''' Prefers the Duration item and falls back to TotalDuration when Duration is missing or
        ''' not a double. Example: Duration missing (-1) and TotalDuration 3.0 give 3.0. When both
        ''' are missing, the result is 0.
        ''' </summary>
        Private Shared Function GetDuration(measurement As SingleMeasurement) As Double
            Dim measurementItem = (From m In measurement.MeasurementItemCollection Where m.IdentifierTriple.ItemType.Id = ItemTypes.TotalDuration.Id).FirstOrDefault()

            Dim measurementItemDuration = (From m In measurement.MeasurementItemCollection Where m.IdentifierTriple.ItemType.Id = ItemTypes.Duration.Id).FirstOrDefault()

            Dim durationFromTotalDuration = GetTimeFromMeasurementItem(measurementItem)
            Dim durationFromAcquisitionTime = GetTimeFromMeasurementItem(measurementItemDuration)

            ' Without this reset, both values would be -1 and the fallback below would return -1
            ' as the duration.
            If durationFromAcquisitionTime < 0 AndAlso durationFromTotalDuration < 0 Then
                durationFromAcquisitionTime = 0
            End If

            durationFromAcquisitionTime = If(durationFromAcquisitionTime < 0, durationFromTotalDuration, durationFromAcquisitionTime)

            Return durationFromAcquisitionTime
        End Function

        ''' <summary>
        ''' -1 is the marker for "no usable time": it is returned both when the item is missing and
        ''' when its result is not a ValueOfDouble.
        ''' </summary>
        Private Shared Function GetTimeFromMeasurementItem(m As MeasurementItem) As Double
            Dim result As Double
            If m Is Nothing Then
                result = -1
            Else
                Dim _result = -1.0
                Dim valueOfTime As ValueOfDouble = TryCast(m.Result, ValueOfDouble)
                If Not valueOfTime Is Nothing Then
                    _result = valueOfTime.Data
                End If
                result = _result
            End If

            Return result
        End Function

        ''' <summary>
        ''' The start index is the pre-signal time in samples, and the end adds the duration in
        ''' samples; each quotient is rounded to Integer on its own.
        ''' </summary>
        Private Shared Function GetMainSignalStartStopSampleIndex(duration As Double, sampleInterval As Double, preMainSignalDuration As Double) As CellAddress
            Dim startIndex As Integer = preMainSignalDuration / sampleInterval
            Dim endIndex As Integer = startIndex + CInt(duration / sampleInterval)
            Return New CellAddress(startIndex, endIndex)
        End Function

        ''' <summary>
        ''' Called with Nothing on success and with the exception on failure, either by the exporter
        ''' or by the catch block. This may run off the UI thread, so cursor and toast changes are
        ''' posted to the dispatcher.
        ''' </summary>
        Protected Sub WaveExportToExcelFinished(exception As Exception)
            _stopWatch.Stop()
            Log.Log(LogLevel.Info, "Wave Export to Excel finished after " & _stopWatch.Elapsed.ToString())

            RecordTelemetryEvent(exception)

            GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                      Messenger.Default.Send(New HideWaitCursorMessage())
                                                      If Not exception Is Nothing Then
                                                          HandleExportException(exception)
                                                      Else
                                                          ShowExportSucceededMessage()
                                                      End If
                                                  End Sub)
        End Sub

        ''' <summary>
        ''' Reads the stopwatch after it has been stopped, so the reported duration matches the
        ''' logged one; the error message is added only on failure.
        ''' </summary>
        Private Sub RecordTelemetryEvent(exception As Exception)
            Dim trackingInfo As Dictionary(Of String, String) = New Dictionary(Of String, String)
            trackingInfo.Add("ExportDuration", Telemetry.TranslateElapsedSecondsForTracking(_stopWatch))
            If Not exception Is Nothing Then
                trackingInfo.Add("ExportError", exception.Message)
            End If

            Telemetry.Current.TrackEvent("Excel Export Single Measurement", trackingInfo)
        End Sub

        Private Shared Sub HandleExportException(exception As Exception)
            ' Only the exact row-limit exception type gets the "too large" warning; every other
            ' exception, including subclasses, is logged as an error and gets the failure toast.
            If exception.[GetType]() Is GetType(TargetWorksheetRowLimitReachedException) Then
                Log.Warn("Wave Excel Export Error: Too large", exception)
                ShowExportLimitReachedMessage()
            Else
                Log.Log(LogLevel.Error, "Wave Excel Export Error", exception)
                ShowExportFailedMessage()
            End If
        End Sub

        Private Shared Sub ShowExportLimitReachedMessage()

            Dim toast = New ToastWarning(ViewModelResources.Toast_WaveExportLimitReached_Title, ViewModelResources.Toast_WaveExportLimitReached_Message, ToastClosingMode.WithUserConfirmation())
            Dim [showToastMessage] = New ShowToastMessage(toast)
            Messenger.Default.Send([showToastMessage])
        End Sub

        Private Shared Sub ShowExportFailedMessage()
            Dim toast = New ToastFail(ViewModelResources.Toast_WaveExportFailed_Title, ViewModelResources.Toast_WaveExportFailed_Message, ToastClosingMode.WithUserConfirmation())
            Dim [showToastMessage] = New ShowToastMessage(toast)
            Messenger.Default.Send([showToastMessage])

        End Sub

        Private Shared Sub ShowExportSucceededMessage()

            ' The success toast hides itself after 3000 ms and does not bring the main window to
            ' the front.
            Dim toast As ToastBase = New ToastSuccess(ViewModelResources.Toast_WaveExportSucceeded_Title, ViewModelResources.Toast_WaveExportSucceeded_Message, ToastClosingMode.AutoHide()) With {
                .AutoHideTimeoutInMilliSeconds = 3000
            }
            Dim [showToastMessage] = New ShowToastMessage(toast) With {
                .ActivateMainWindow = False
            }
            Messenger.Default.Send([showToastMessage])
        End Sub

    End Class
End Namespace
