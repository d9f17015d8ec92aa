' Connects a measurement recorder to the view model's SingleMeasurement. Start and stop requests
' from the messenger go to the recorder. The recorder's new-exposure, real-time and finished
' events either start a new measurement, merge results into the current one, or finalize it. An
' event belongs to the current exposure only when its DgId and DgDateTime match the stored
' NuggetRawId and StartTime items; otherwise the measurement is replaced and
' CurrentMeasurementRenewed is broadcast. Result keys from the previous update are kept, so
' results that vanish from a later update are removed from the measurement.
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Yukon.YukonClient.Contracts
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports Obdedex.MeasurementFramework.Units
Imports System.Reflection

Namespace YukonAdapters
    Public Class MeasurementRecorderAdapter
        Implements IDisposable

        Private Shared ReadOnly _log As Logger = New Logger(GetType(MeasurementRecorderAdapter).FullName)

        Private ReadOnly _measurementWaveResultTranslatorFactory As IMeasurementWaveResultTranslatorFactory
        Private ReadOnly _measurementRecorder As IRecordMeasurements
        Private ReadOnly _messenger As IMessenger
        ''' <summary>
        ''' Holds the exposure in progress. It is Nothing before the first event and again after a
        ''' finished event, so the next event always builds a fresh measurement.
        ''' </summary>
        Private _currentMeasurement As SingleMeasurement = Nothing
        ''' <summary>
        ''' Holds the (type with unit, sensor) keys seen in the previous update.
        ''' RemoveDeprecatedResults compares the next update against this baseline and then replaces
        ''' it.
        ''' </summary>
        Private _lastRealTimeResults As New List(Of Tuple(Of TypeAndUnit, SensorType))

        Sub New(measurementRecorder As IRecordMeasurements,
                measurementWaveResultTranslatorFactory As IMeasurementWaveResultTranslatorFactory,
                messenger As IMessenger)

            _measurementRecorder = measurementRecorder
            _measurementWaveResultTranslatorFactory = measurementWaveResultTranslatorFactory
            _messenger = messenger
            ' Dispose removes these same three handlers and both messenger registrations.
            AddHandler _measurementRecorder.NewExposureStarted, AddressOf OnNewExposureStartedEvent
            AddHandler _measurementRecorder.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdatedEvent
            AddHandler _measurementRecorder.FinishedMeasurement, AddressOf OnFinishedMeasurementEvent

            _messenger.Register(Of RequestStartRecordingMessage)(Me, AddressOf OnRequestStartRecording)
            _messenger.Register(Of RequestStopRecordingMessage)(Me, AddressOf OnRequestStopRecording)
        End Sub

        ''' <summary>
        ''' A CommandNotAllowedException is only logged, so a refused command never reaches the
        ''' message sender. Any other exception propagates.
        ''' </summary>
        Private Sub OnRequestStopRecording(msg As RequestStopRecordingMessage)
            _log.Log(LogLevel.Verbose, "Enter")
            Try
                _measurementRecorder.StopRecording()
            Catch e As CommandNotAllowedException
                _log.Error("StopRecording failed", e)
            End Try
        End Sub

        ''' <summary>
        ''' Handles refusal the same way as OnRequestStopRecording.
        ''' </summary>
        Private Sub OnRequestStartRecording(msg As RequestStartRecordingMessage)
            _log.Log(LogLevel.Verbose, "Enter")
            Try
                _measurementRecorder.StartRecording()
            Catch e As CommandNotAllowedException
                _log.Error("StartRecording failed", e)
            End Try
        End Sub

        Private Sub OnNewExposureStartedEvent(sender As Object, e As YukonDataEventArgs)
            _log.Log(LogLevel.Verbose, "Enter")
            StartNewMeasurement(e.Results)
        End Sub

        Private Sub OnRealTimeValuesUpdatedEvent(sender As Object, e As YukonDataEventArgs)
            _log.Log(LogLevel.Verbose, "Enter")
            UpdateRealTimeValues(e.Results)
        End Sub

        ''' <summary>
        ''' A finished event may arrive with no current measurement, or for a different exposure. In
        ''' that case it starts one from the final results, which also broadcasts the renewal, so
        ''' FinishMeasurement always has a measurement to work on.
        ''' </summary>
        Private Sub OnFinishedMeasurementEvent(sender As Object, e As YukonDataEventArgs)
            _log.Log(LogLevel.Verbose, "Enter")

            If _currentMeasurement Is Nothing OrElse Not AreSameExposure(_currentMeasurement, e.Results) Then
                StartNewMeasurement(e.Results)
            Else
                UpdateResultsIfAny(e.Results)
            End If

            FinishMeasurement()
            ' Cleared so that the next event of any kind opens a new measurement instead of adding
            ' to the finished one.
            _currentMeasurement = Nothing
        End Sub

        ''' <summary>
        ''' Order matters. Initialization first gives the measurement its health, state, stack and
        ''' version items. Results are applied next. The renewal message is sent last, so receivers
        ''' get an already populated measurement.
        ''' </summary>
        Private Sub StartNewMeasurement(results As YukonDataDictionary)
            _log.Log(LogLevel.Verbose, "Enter")
            _currentMeasurement = New SingleMeasurement()
            InitMeasurement()
            UpdateResultsIfAny(results)
            _messenger.Send(New CurrentMeasurementRenewed(_currentMeasurement))
        End Sub

        Private Sub UpdateRealTimeValues(results As YukonDataDictionary)
            _log.Log(LogLevel.Verbose, "Enter")

            ' A real-time update for an unknown exposure replaces the measurement;
            ' StartNewMeasurement already applies the results, so the method returns.
            If _currentMeasurement Is Nothing OrElse Not AreSameExposure(_currentMeasurement, results) Then
                StartNewMeasurement(results)
                Return
            End If

            UpdateResultsIfAny(results)
        End Sub

        ''' <summary>
        ''' Both checks must pass, and the start-time check runs only when the ids match. For
        ''' example, stored id 7 with incoming DgId 7 but a different DgDateTime gives False, which
        ''' leads to a new measurement.
        ''' </summary>
        Private Shared Function AreSameExposure(measurement As SingleMeasurement, newResults As YukonDataDictionary) As Boolean
            Dim areSame As Boolean = HaveSameIds(measurement, newResults)

            If areSame Then
                areSame = HaveSameStartTime(measurement, newResults)
            End If
            Return areSame
        End Function

        ''' <summary>
        ''' Returns False when the measurement has no NuggetRawId item or the results lack "DgId".
        ''' The result is True only for equal integers after CInt conversion.
        ''' </summary>
        Private Shared Function HaveSameIds(measurement As SingleMeasurement, newResults As YukonDataDictionary) As Boolean
            Dim result As Boolean = False
            Dim nuggetIdItem As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.NuggetRawId).FirstOrDefault()

            If nuggetIdItem IsNot Nothing Then
                Dim oldDgId As Integer = CInt(nuggetIdItem.Result.Data)

                If newResults.ContainsKey("DgId") Then
                    Dim newDgId As Integer = CInt(newResults("DgId"))
                    result = (oldDgId = newDgId)
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Date.Compare returning 0 requires equal tick values, so even a sub-second difference
        ''' counts as a new exposure.
        ''' </summary>
        Private Shared Function HaveSameStartTime(measurement As SingleMeasurement, newResults As YukonDataDictionary) As Boolean
            Dim result As Boolean = False
            Dim startTimeItem As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.StartTime).FirstOrDefault()

            If startTimeItem IsNot Nothing Then
                Dim oldStartTime As Date = CDate(startTimeItem.Result.Data)

                If newResults.ContainsKey("DgDateTime") Then
                    Dim newStartTime As Date = CDate(newResults("DgDateTime"))
                    result = (Date.Compare(oldStartTime, newStartTime) = 0)
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Every new measurement starts as Success/Initializing, tagged with the "Yukon" stack
        ''' string, before any results are applied.
        ''' </summary>
        Private Sub InitMeasurement()
            _log.Log(LogLevel.Verbose, "Enter")

            Dim manipulator As New MeasurementManipulator(_currentMeasurement)
            manipulator.SetHealth(MeasurementHealth.Success)
            manipulator.SetState(MeasurementState.Initializing)
            manipulator.GetOrCreateItemWithValue(ItemTypes.MeasurementStack, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice, New ValueOfString("Yukon"))

            AddApplicationVersion(manipulator)
        End Sub

        Private Shared Sub AddApplicationVersion(manipulator As MeasurementManipulator)
            Dim applicationAssembly As Assembly = Assembly.GetEntryAssembly()

            If applicationAssembly Is Nothing Then
                applicationAssembly = Assembly.GetExecutingAssembly()
            End If

            Dim versionObj As Version = applicationAssembly.GetName().Version
            Dim applicationVersionString As String = $"Accu-Gold {versionObj.Major}.{versionObj.Minor}.{versionObj.Build}.{versionObj.Revision}"
            Dim informalVersion As String = FileVersionInfo.GetVersionInfo(applicationAssembly.Location).ProductVersion

            manipulator.GetOrCreateItemWithValue(ItemTypes.ApplicationVersion, Sensors.System, DeviceTypes.AccuGoldUsbDevice, New ValueOfString(applicationVersionString))
            manipulator.GetOrCreateItemWithValue(ItemTypes.ApplicationInformalVersion, Sensors.System, DeviceTypes.AccuGoldUsbDevice, New ValueOfString(informalVersion))
        End Sub

        ''' <summary>
        ''' An empty dictionary changes nothing, and the state stays as it was. Otherwise the order
        ''' is: translate all results, drop results missing since the last update, apply waves, then
        ''' mark the measurement Measuring.
        ''' </summary>
        Private Sub UpdateResultsIfAny(results As YukonDataDictionary)
            _log.Log(LogLevel.Verbose, "Enter")
            If results.Count > 0 Then
                ' Converted before UpdateWavesIfAny removes the "Waves" entry, so this conversion
                ' still sees the full dictionary.
                Dim rawResults As ReadOnlyRawResultDictionary = New YukonDataToRawResultsConverter().Convert(results)
                Dim translator As New MeasurementResultTranslator(_currentMeasurement)
                translator.UpdateResults(rawResults)
                RemoveDeprecatedResults(rawResults)

                UpdateWavesIfAny(results)

                Dim manipulator As New MeasurementManipulator(_currentMeasurement)
                manipulator.SetState(MeasurementState.Measuring)
            End If
        End Sub

        ''' <summary>
        ''' Removes "Waves" from the dictionary it is given, which is the event's own data. The wave
        ''' subdictionary and the remaining results are converted separately. The wave translator
        ''' gets both, and runs only when at least one wave result exists.
        ''' </summary>
        Private Sub UpdateWavesIfAny(results As YukonDataDictionary)
            If results.ContainsKey("Waves") Then
                Dim waves As YukonDataDictionary = TryCast(results("Waves"), YukonDataDictionary)
                Dim converter As New YukonDataToRawResultsConverter()
                Dim waveRawResults As ReadOnlyRawResultDictionary = converter.Convert(waves)
                results.Remove("Waves")
                Dim otherRawResults As ReadOnlyRawResultDictionary = converter.Convert(results)

                If waveRawResults.Count > 0 Then
                    _measurementWaveResultTranslatorFactory.Create(_currentMeasurement).UpdateWaveResults(otherRawResults, waveRawResults)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets Finishing, derives the total items from the per-exposure items, then sets Finished.
        ''' </summary>
        Private Sub FinishMeasurement()
            Dim manipulator As New MeasurementManipulator(_currentMeasurement)
            manipulator.SetState(MeasurementState.Finishing)
            AddTotalPulseCount(_currentMeasurement)
            AddTotalDuration(_currentMeasurement)
            AddTotalDose(_currentMeasurement)
            manipulator.SetState(MeasurementState.Finished)
        End Sub

        ''' <summary>
        ''' Adds one TotalDose item per Dose item, copying its result and its sensor and device. It
        ''' does not check for an existing TotalDose. The CType throws if a dose result is not a
        ''' ValueOfDouble.
        ''' </summary>
        Private Shared Sub AddTotalDose(measurement As SingleMeasurement)
            For Each doseItem As MeasurementItem In measurement.MeasurementItemCollection.Items(ItemTypes.Dose)
                If doseItem IsNot Nothing Then
                    Dim doseResult As ValueOfDouble = CType(doseItem.Result, ValueOfDouble)
                    Dim totalDoseIdTriple As New MeasurementItemIdentifierTriple(ItemTypes.TotalDose, doseItem.IdentifierTriple.SensorType, doseItem.IdentifierTriple.DeviceType)
                    Dim totalDoseItem As MeasurementItem = New MeasurementItem(doseResult, totalDoseIdTriple)
                    measurement.MeasurementItemCollection.Add(totalDoseItem)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Runs only when no TotalDuration exists yet. It copies the first Duration value as
        ''' seconds from the digitizer sensor, marked as a manual source.
        ''' </summary>
        Private Shared Sub AddTotalDuration(measurement As SingleMeasurement)
            If Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TotalDuration) Then
                Dim durationItem As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.Duration).FirstOrDefault()

                If durationItem IsNot Nothing Then
                    Dim wrapper As New MeasurementWrapper(measurement)
                    wrapper.SetMeasurementResult(ItemTypes.TotalDuration, Sensors.Digitizer, SensorTypeSource.Manual, StandardUnits.Second, CType(durationItem.Result, ValueOfDouble).Data)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Runs only when no TotalPulseCount exists. It copies the first PulseCount result,
        ''' converted with CInt, as an integer value.
        ''' </summary>
        Private Shared Sub AddTotalPulseCount(measurement As SingleMeasurement)
            If measurement IsNot Nothing AndAlso Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TotalPulseCount) Then
                Dim pulseCountItem As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.PulseCount).FirstOrDefault()

                If pulseCountItem IsNot Nothing Then
                    Dim totalPulseCount As Integer = CInt(pulseCountItem.Result.Data)
                    Dim wrapper As New MeasurementWrapper(measurement)
                    wrapper.SetMeasurementResult(ItemTypes.TotalPulseCount, Sensors.Digitizer, New ValueOfInteger(totalPulseCount))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Removes the previous keys that are absent now, then makes the current keys the baseline.
        ''' For example, previous {Dose/Gy on sensor A, Rate on sensor A} and new {Dose/Gy on sensor
        ''' A} removes sensor A's Rate items.
        ''' </summary>
        Private Sub RemoveDeprecatedResults(results As ReadOnlyRawResultDictionary)
            Dim newResults As List(Of Tuple(Of TypeAndUnit, SensorType)) = ConvertToTypeAndUnitAndSensor(results)

            Dim resultsToRemove As List(Of Tuple(Of TypeAndUnit, SensorType)) =
                    DeterminResultsToRemove(newResults)

            RemoveFromCurrentMeasurement(resultsToRemove)
            _lastRealTimeResults = newResults
        End Sub

        Private Shared Function ConvertToTypeAndUnitAndSensor(results As ReadOnlyRawResultDictionary) As List(Of Tuple(Of TypeAndUnit, SensorType))
            Dim newResults As New List(Of Tuple(Of TypeAndUnit, SensorType))

            For Each rawResult As KeyValuePair(Of String, MeasurementRawResult) In results
                newResults.Add(MeasurementResultTranslatorBase.GetItemTypeAndSensorType(rawResult))
            Next

            Return newResults
        End Function

        ''' <summary>
        ''' List.Contains uses the tuple's Equals, which compares both components. Nothing entries
        ''' in the old list are skipped.
        ''' </summary>
        Private Function DeterminResultsToRemove(newResults As List(Of Tuple(Of TypeAndUnit, SensorType))) As List(Of Tuple(Of TypeAndUnit, SensorType))
            Dim resultsToRemove As New List(Of Tuple(Of TypeAndUnit, SensorType))

            For Each item In _lastRealTimeResults

                If item IsNot Nothing AndAlso Not newResults.Contains(item) Then
                    resultsToRemove.Add(item)
                End If
            Next

            Return resultsToRemove
        End Function

        Private Sub RemoveFromCurrentMeasurement(delta As List(Of Tuple(Of TypeAndUnit, SensorType)))
            For Each item In delta
                ' All items with the same type and sensor (independently of units) should be removed
                Dim items As List(Of MeasurementItem) = _currentMeasurement.MeasurementItemCollection.Items(item.Item1.ItemType).
                    Where(Function(x) x.IdentifierTriple.SensorType.Id = item.Item2.Id).
                    ToList()

                ' The matches were copied with ToList first, so removing them does not modify the
                ' collection being enumerated.
                For Each itm In items
                    _currentMeasurement.MeasurementItemCollection.Remove(itm)
                Next
            Next
        End Sub

#Region "IDisposable Support"
        ''' <summary>
        ''' Set on every call, so later Dispose calls do nothing.
        ''' </summary>
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If _measurementRecorder IsNot Nothing Then
                        RemoveHandler _measurementRecorder.NewExposureStarted, AddressOf OnNewExposureStartedEvent
                        RemoveHandler _measurementRecorder.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdatedEvent
                        RemoveHandler _measurementRecorder.FinishedMeasurement, AddressOf OnFinishedMeasurementEvent
                    End If
                    _messenger.Unregister(Of RequestStartRecordingMessage)(Me)
                    _messenger.Unregister(Of RequestStopRecordingMessage)(Me)

                    ' Only a measurement still in progress is disposed here; finished measurements
                    ' were already released by setting the field to Nothing.
                    If _currentMeasurement IsNot Nothing Then
                        _currentMeasurement.Dispose()
                        _currentMeasurement = Nothing
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
