' Turns the events of a Klondike measurement recorder into one SingleMeasurement object that other
' view-model code receives by message. The constructor subscribes to three recorder events.
' New-exposure and real-time events either start a fresh measurement or merge results into the
' current one, depending on whether the incoming "DgId" and "DgDateTime" match the measurement's
' stored raw-id and start-time items. Every start sends a CurrentMeasurementRenewed message
' carrying the new object. The finished event adds derived total items, sets the state to
' Displayed and drops the reference. Between updates, _lastRealTimeResults keeps the item/sensor
' pairs of the previous update, so items missing from the next update are removed.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.Klondike.KlondikeProtocol
Imports Talbelia.Astatine.Klondike

Namespace Klondike
Public Class MeasurementRecorderAdapter
  Implements IDisposable

#Region "Private consts"
  Private Shared ReadOnly _log As Logger = New Logger(GetType(MeasurementRecorderAdapter).FullName)
#End Region

#Region "Private attributes"
  Private ReadOnly _measurementWaveResultTranslatorFactory As IMeasurementWaveResultTranslatorFactory
  Private ReadOnly _measurementRecorder As IRecordKlondikeMeasurements
  ''' <summary>
  ''' Nothing before the first event and after each finished event; every handler treats Nothing as
  ''' a reason to start a new measurement.
  ''' </summary>
  Private _currentMeasurement As SingleMeasurement = Nothing
  ''' <summary>
  ''' Item-type/sensor pairs from the previous non-empty update. It starts empty, so the first
  ''' update removes nothing. It is not cleared when a new measurement starts, so the first update
  ''' of a new measurement is compared with the last update of the previous one.
  ''' </summary>
  Private _lastRealTimeResults As New List(Of Tuple(Of TypeAndUnit, SensorType))
  Private disposedValue As Boolean
#End Region

#Region "Constructor"
  Public Sub New(ByVal measurementRecorder As IRecordKlondikeMeasurements, ByVal measurementWaveResultTranslatorFactory As IMeasurementWaveResultTranslatorFactory)
    _measurementRecorder = measurementRecorder
    _measurementWaveResultTranslatorFactory = measurementWaveResultTranslatorFactory
    ' Dispose removes exactly these three handlers, so a handler added here must also be removed
    ' there.
    AddHandler _measurementRecorder.NewExposureStarted, AddressOf OnNewExposureStartedEvent
    AddHandler _measurementRecorder.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdatedEvent
    AddHandler _measurementRecorder.FinishedMeasurement, AddressOf OnFinishedMeasurementEvent
  End Sub

#End Region

#Region "Event handlers"
  Private Sub OnNewExposureStartedEvent(ByVal sender As System.Object, ByVal e As KlondikeDataEventArgs)
    _log.Log(LogLevel.Debug, "Enter")
    StartNewMeasurement(e.Results)
  End Sub

  Private Sub OnRealTimeValuesUpdatedEvent(ByVal sender As System.Object, ByVal e As KlondikeDataEventArgs)
    _log.Log(LogLevel.Debug, "Enter")
    UpdateRealTimeValues(e.Results)
  End Sub

  Private Sub OnFinishedMeasurementEvent(ByVal sender As System.Object, ByVal e As KlondikeDataEventArgs)
    _log.Log(LogLevel.Debug, "Enter")
    ' A finish event can arrive for an exposure never seen, or for a different one than the
    ' current one. In that case a measurement is built from the final results, so finishing never
    ' runs on a null or foreign measurement.
    If _currentMeasurement Is Nothing OrElse Not AreSameExposure(_currentMeasurement, e.Results) Then
      StartNewMeasurement(e.Results)
    Else
      UpdateResultsIfAny(e.Results)
    End If
    FinishMeasurement()
    ' Only dereferenced, not disposed, so the later Dispose of this adapter no longer touches it.
    ' The next event of any kind starts a new measurement, even with the same DgId and time.
    _currentMeasurement = Nothing
  End Sub
#End Region

#Region "Private methods"
  Private Sub StartNewMeasurement(ByVal results As KlondikeDataDictionary)
    _log.Log(LogLevel.Debug, "Enter")
    ' The order matters: create, initialise, merge this event's results, then announce. Receivers
    ' of the message therefore get an object that already holds the state, version items and first
    ' results.
    _currentMeasurement = New SingleMeasurement()
    InitMeasurement()
    UpdateResultsIfAny(results)
    Messenger.Default.Send(New CurrentMeasurementRenewed(_currentMeasurement))
  End Sub

  Private Sub UpdateRealTimeValues(ByVal results As KlondikeDataDictionary)
    _log.Log(LogLevel.Debug, "Enter")
    ' This is the same exposure test as in the finish handler. An update for another exposure
    ' silently starts a new measurement without finishing the old one.
    If _currentMeasurement Is Nothing OrElse Not AreSameExposure(_currentMeasurement, results) Then
      StartNewMeasurement(results)
    Else
      UpdateResultsIfAny(results)
    End If
  End Sub

  Private Shared Function AreSameExposure(ByVal measurement As SingleMeasurement, ByVal newResults As KlondikeDataDictionary) As Boolean
    ' Both checks must pass, and the start time is only checked when the ids match. Example:
    ' stored id 7 with time T, incoming DgId 7 with a different DgDateTime gives False, so a new
    ' measurement starts.
    Dim areTheSame As Boolean = HaveSameIds(measurement, newResults)
    If areTheSame Then areTheSame = HaveSameStartTime(measurement, newResults)
    Return areTheSame
  End Function

  Private Shared Function HaveSameIds(ByVal measurement As SingleMeasurement, ByVal newResults As KlondikeDataDictionary) As Boolean
    Dim areTheSame As Boolean = False
    ' The first NuggetRawId item is used. Without one, or if the results lack "DgId", the result
    ' is False, which forces a new measurement.
    Dim nuggetRawIdItem = measurement.MeasurementItemCollection.Items(Talbelia.Devices.AccuGold.Definitions.ItemTypes.NuggetRawId).FirstOrDefault
    If (nuggetRawIdItem IsNot Nothing) Then 'measurement started
      ' CInt is applied on both sides so that numerically equal ids compare equal regardless of
      ' their boxed numeric type. A value that cannot be converted throws.
      Dim measurementDgId = CInt(nuggetRawIdItem.Result.Data)
      If newResults.ContainsKey("DgId") Then
        Dim resultsDgId = CInt(newResults("DgId"))
        areTheSame = measurementDgId = resultsDgId
      End If
    End If
    Return areTheSame
  End Function

  Private Shared Function HaveSameStartTime(ByVal measurement As SingleMeasurement, ByVal newResults As KlondikeDataDictionary) As Boolean
    Dim areTheSame As Boolean = False
    Dim timeItem = measurement.MeasurementItemCollection.Items(Talbelia.Devices.AccuGold.Definitions.ItemTypes.StartTime).FirstOrDefault
    If (timeItem IsNot Nothing) Then 'measurement started
      ' This compares the stored start time with "DgDateTime" by exact DateTime equality. A
      ' missing item or key gives False.
      Dim measurementStartTime = CDate(timeItem.Result.Data)
      If newResults.ContainsKey("DgDateTime") Then
        Dim resultsStartTime = CDate(newResults("DgDateTime"))
        areTheSame = measurementStartTime = resultsStartTime
      End If
    End If
    Return areTheSame
  End Function

  ''' <summary>
  ''' Sets up a fresh measurement before any results are merged. Health starts Ok and state
  ''' Prepared, and a "Klondike" stack item and version items are added. The state moves on to
  ''' Gathering only once non-empty results arrive.
  ''' </summary>
  Private Sub InitMeasurement()
    _log.Log(LogLevel.Debug, "Enter")
    Dim manipulator = New MeasurementManipulator(_currentMeasurement)
    manipulator.SetHealth(MeasurementHealth.Ok)
    manipulator.SetState(MeasurementState.Prepared)
    manipulator.GetOrCreateItemWithValue(Talbelia.Devices.AccuGold.Definitions.ItemTypes.MeasurementStack,
                                         Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer,
                                         Talbelia.Devices.AccuGold.Definitions.DeviceTypes.AccuGoldUsbDevice, New Obdedex.MeasurementFramework.Values.ValueOfString("Klondike"))
    AddApplicationVersion(manipulator)
  End Sub

  ''' <summary>
  ''' Adds the application version(also an informal version) to the measurement
  ''' </summary>
  ''' <param name="manipulator">The measurement which new item will added to </param>
  Private Shared Sub AddApplicationVersion(ByVal manipulator As MeasurementManipulator)
    ' GetEntryAssembly returns Nothing when there is no managed entry point, as under some hosts,
    ' so the executing assembly is used instead.
    Dim viewModelAssembly = System.Reflection.Assembly.GetEntryAssembly()
    If viewModelAssembly Is Nothing Then
      viewModelAssembly = System.Reflection.Assembly.GetExecutingAssembly()
    End If
    Dim version = viewModelAssembly.GetName.Version
    Dim versionResult = String.Format("Accu-Gold {0}.{1}.{2}.{3}", version.Major, version.Minor, version.Build, version.Revision)
    ' The file's product version string, which can differ from the four-part assembly version
    ' above.
    Dim informalVersion = FileVersionInfo.GetVersionInfo(viewModelAssembly.Location).ProductVersion
    manipulator.GetOrCreateItemWithValue(Talbelia.Devices.AccuGold.Definitions.ItemTypes.ApplicationVersion,
                                         Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer,
                                         Talbelia.Devices.AccuGold.Definitions.DeviceTypes.AccuGoldUsbDevice, New Obdedex.MeasurementFramework.Values.ValueOfString(versionResult))
    manipulator.GetOrCreateItemWithValue(Talbelia.Devices.AccuGold.Definitions.ItemTypes.ApplicationInformalVersion,
                                         Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer,
                                         Talbelia.Devices.AccuGold.Definitions.DeviceTypes.AccuGoldUsbDevice, New Obdedex.MeasurementFramework.Values.ValueOfString(informalVersion))
  End Sub

  Private Sub UpdateResultsIfAny(ByVal results As KlondikeDataDictionary)
    _log.Log(LogLevel.Debug, "Enter")
    ' An empty dictionary changes nothing: no translation, no removal, no state change, and
    ' _lastRealTimeResults keeps the previous update.
    If results.Count > 0 Then
      Dim dataTransformer = New KlondikeDataToRawResultsConverter()
      Dim updatedResults = dataTransformer.Convert(results)
      Dim translator As New MeasurementResultTranslator(_currentMeasurement)
      translator.UpdateResults(updatedResults)
      ' Runs after translation so that pairs present in the last update but absent from this one
      ' are removed from the measurement.
      RemoveDeprecatedResults(updatedResults)

      ' This mutates the caller's dictionary by removing "Waves". updatedResults was converted
      ' before that removal, so it still reflects the full dictionary.
      UpdateWavesIfAny(results)
      Dim manipulator = New MeasurementManipulator(_currentMeasurement)
      ' Set on every non-empty update, including the one the finish handler makes just before
      ' FinishMeasurement sets Finished.
      manipulator.SetState(MeasurementState.Gathering)
    End If
  End Sub

  Private Sub UpdateWavesIfAny(ByVal results As KlondikeDataDictionary)
    If results.ContainsKey("Waves") Then
      Dim waveResults As KlondikeDataDictionary = TryCast(results("Waves"), KlondikeDataDictionary)
      Dim dataTransformer = New KlondikeDataToRawResultsConverter
      Dim updatedWaveResults As ReadOnlyRawResultDictionary = dataTransformer.Convert(waveResults)
      ' Removing the nested wave dictionary leaves only the ordinary results for the second
      ' conversion. The translator receives both sets.
      results.Remove("Waves")
      Dim updatedDrcResults As ReadOnlyRawResultDictionary = dataTransformer.Convert(results)

      ' The wave translator is only created when the wave dictionary produced at least one raw
      ' result.
      If updatedWaveResults.Count > 0 Then
        Dim translator = _measurementWaveResultTranslatorFactory.Create(_currentMeasurement)
        translator.UpdateWaveResults(updatedDrcResults, updatedWaveResults)
      End If
    End If
  End Sub

  ''' <summary>
  ''' State goes to Finished before the totals are derived, then to Displayed once they are added.
  ''' </summary>
  Private Sub FinishMeasurement()
    Dim manipulator = New MeasurementManipulator(_currentMeasurement)
    manipulator.SetState(MeasurementState.Finished)
    AddTotalPulseCount(_currentMeasurement)
    AddTotalDuration(_currentMeasurement)
    AddTotalDose(_currentMeasurement)
    manipulator.SetState(MeasurementState.Displayed)
  End Sub

  Private Shared Sub AddTotalDose(ByVal measurement As SingleMeasurement)
    ' Adds, for each Dose item, a TotalDose item with the same sensor and device and a
    ' DosePerTotalDose item holding 1 with an empty unit. Unlike the other total methods, it does
    ' not check for an existing total first.
    For Each measurementItem In measurement.MeasurementItemCollection.Items(Talbelia.Devices.AccuGold.Definitions.ItemTypes.Dose)
      If (measurementItem IsNot Nothing) Then
        'add TotalDose...
        Dim valueDose = DirectCast(measurementItem.Result, Obdedex.MeasurementFramework.Values.ValueOfDouble)
        Dim totalDoseIdentifier = New MeasurementItemIdentifierTriple(Talbelia.Devices.AccuGold.Definitions.ItemTypes.TotalDose,
                                                                      measurementItem.IdentifierTriple.SensorType,
                                                                      measurementItem.IdentifierTriple.DeviceType)
        ' The TotalDose item shares the same value instance as its Dose item.
        Dim totalDoseItem = New MeasurementItem(valueDose, totalDoseIdentifier)
        measurement.MeasurementItemCollection.Add(totalDoseItem)

        'add DosePerTotalDose...
        Dim valueDosePerTotal = New Obdedex.MeasurementFramework.Values.ValueOfDouble(1, 4, Obdedex.MeasurementFramework.Units.StandardUnits.Empty)
        Dim dosePerTotalIdentifier = New MeasurementItemIdentifierTriple(Talbelia.Devices.AccuGold.Definitions.ItemTypes.DosePerTotalDose,
                                                                         measurementItem.IdentifierTriple.SensorType,
                                                                         measurementItem.IdentifierTriple.DeviceType)
        Dim dosePerTotalItem = New MeasurementItem(valueDosePerTotal, dosePerTotalIdentifier)
        measurement.MeasurementItemCollection.Add(dosePerTotalItem)
      End If
    Next
  End Sub
  ''' <summary>
  ''' Adds the TotalDuration to the measurement
  ''' </summary>
  ''' <param name="measurement">The measurement which new item will added to </param>
  Private Shared Sub AddTotalDuration(ByVal measurement As SingleMeasurement)
    ' Added only once: the value of the first Duration item is copied, in seconds, under the
    ' Digitizer sensor. Without a Duration item nothing is added.
    If Not measurement.MeasurementItemCollection.ItemTypes.Contains(Talbelia.Devices.AccuGold.Definitions.ItemTypes.TotalDuration) Then
      Dim durationItem = measurement.MeasurementItemCollection.Items(Talbelia.Devices.AccuGold.Definitions.ItemTypes.Duration).FirstOrDefault
      If durationItem IsNot Nothing Then
        Dim durationInSec = DirectCast(durationItem.Result, Obdedex.MeasurementFramework.Values.ValueOfDouble)
        Dim measurementWrapper = New Talbelia.Devices.Digitizer.MeasurementWrapper(measurement)
        measurementWrapper.SetMeasurementResult(Talbelia.Devices.AccuGold.Definitions.ItemTypes.TotalDuration,
                                                Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer,
                                                4,
                                                Obdedex.MeasurementFramework.Units.StandardUnits.Second, durationInSec.Data)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Adds the TotalPulseCount to the measurement
  ''' </summary>
  ''' <param name="measurement">The measurement which new item will added to </param>
  Private Shared Sub AddTotalPulseCount(ByVal measurement As SingleMeasurement)
    If measurement Is Nothing Then Exit Sub
    ' Added only once, from the first PulseCount item converted with CInt, under the Digitizer
    ' sensor. Without a PulseCount item nothing is added.
    If Not measurement.MeasurementItemCollection.ItemTypes.Contains(Talbelia.Devices.AccuGold.Definitions.ItemTypes.TotalPulseCount) Then
      Dim pulseCountItem = measurement.MeasurementItemCollection.Items(Talbelia.Devices.AccuGold.Definitions.ItemTypes.PulseCount).FirstOrDefault
      If pulseCountItem IsNot Nothing Then
        Dim pulseCount = CInt(pulseCountItem.Result.Data)
        Dim measurementWrapper = New Talbelia.Devices.Digitizer.MeasurementWrapper(measurement)
        measurementWrapper.SetMeasurementResult(Talbelia.Devices.AccuGold.Definitions.ItemTypes.TotalPulseCount,
                                                Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer,
                                                New Obdedex.MeasurementFramework.Values.ValueOfInteger(pulseCount))
      End If
    End If
  End Sub

  ''' <summary>
  ''' Removes results which are deprecated from the measurement
  ''' </summary>
  ''' <param name="results"></param>
  Private Sub RemoveDeprecatedResults(ByVal results As ReadOnlyRawResultDictionary)
    'Calculate difference between last and actual real time results

    Dim newResults = ConvertToTypeAndUnitAndSensor(results)
    ' Pairs from the previous update that are absent now. Example: previous [(A,s1),(B,s1)] and
    ' new [(A,s1)] give [(B,s1)].
    Dim resultsToDelete = DeterminResultsToRemove(newResults)
    RemoveFromCurrentMeasurement(resultsToDelete)
    'Set actual real time results for next iteration
    _lastRealTimeResults = newResults
  End Sub

  ''' <summary>
  ''' Convert results into a list off ItemTypes and SensorTypes
  ''' </summary>
  ''' <param name="results"></param>
  ''' <returns></returns>
  Private Shared Function ConvertToTypeAndUnitAndSensor(ByVal results As ReadOnlyRawResultDictionary) As List(Of Tuple(Of TypeAndUnit, SensorType))
    Dim actualResults As New List(Of Tuple(Of TypeAndUnit, SensorType))
    For Each rawResult In results
      ' Each raw result becomes one (item type with unit, sensor) pair. Duplicates are kept.
      actualResults.Add(MeasurementResultTranslatorBase.GetItemTypeAndSensorType(rawResult))
    Next
    Return actualResults
  End Function

  ''' <summary>
  ''' Return differences between old and new Results
  ''' </summary>
  ''' <param name="newResults">new Results which should be compared with old Results </param>
  ''' <returns>delta of old and new results</returns>
  Private Function DeterminResultsToRemove(ByVal newResults As List(Of Tuple(Of TypeAndUnit, SensorType))) As List(Of Tuple(Of TypeAndUnit, SensorType))
    Dim delta As New List(Of Tuple(Of TypeAndUnit, SensorType))
    For Each lastRealtimeResult In _lastRealTimeResults
      If lastRealtimeResult IsNot Nothing Then ' Last Result object 
        'if the actual State does not contain the same ItemType 
        'then this ItemType should be deleted
        If Not newResults.Contains(lastRealtimeResult) Then
          delta.Add(lastRealtimeResult)
        End If
      End If
    Next
    Return delta
  End Function

  ''' <summary>
  ''' Removes result which are deprecated from the measurement
  ''' </summary>
  ''' <param name="delta">itemtypes and the relating sensortype which should be deleted from the measurement </param>
  Private Sub RemoveFromCurrentMeasurement(ByVal delta As List(Of Tuple(Of TypeAndUnit, SensorType)))
    For Each result In delta
      ' Matching uses only item type and sensor Id, ignoring unit and device type. ToList takes a
      ' snapshot, so the collection is not modified while it is being enumerated.
      Dim itemsToRemove = _currentMeasurement.MeasurementItemCollection.Items(result.Item1.ItemType).Where(Function(x) x.IdentifierTriple.SensorType.Id = result.Item2.Id).ToList
      For Each item In itemsToRemove
        _currentMeasurement.MeasurementItemCollection.Remove(item)
      Next

    Next
  End Sub


  ''' <summary>
  ''' Unhooks the recorder events so that no handler runs after disposal, then disposes a
  ''' measurement still in progress. disposedValue is set even when disposing is False.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        If _measurementRecorder IsNot Nothing Then
          RemoveHandler _measurementRecorder.NewExposureStarted, AddressOf OnNewExposureStartedEvent
          RemoveHandler _measurementRecorder.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdatedEvent
          RemoveHandler _measurementRecorder.FinishedMeasurement, AddressOf OnFinishedMeasurementEvent
        End If
        If _currentMeasurement IsNot Nothing Then
          _currentMeasurement.Dispose()
          _currentMeasurement = Nothing
        End If
      End If
    End If
    Me.disposedValue = True
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Me.Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region

End Class
End Namespace
