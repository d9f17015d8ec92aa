' Sends a "Measurement Done" telemetry event when a measurement finishes. It listens on the
' messenger for CurrentMeasurementRenewed. Each new measurement replaces the tracked one, and the
' state-changed handler is taken off the old one first. A measurement that is already Finished is
' reported at once; otherwise reporting waits until its state changes to Finished. The payload
' gets the sensor combination, profile file name, duration and each listed item the measurement
' holds, all keyed by name. Dispose unregisters from the messenger and detaches from the current
' measurement.
Imports System.IO
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement

Public Class MeasurementAnalytics
    Implements IDisposable

    Private ReadOnly _telemetry As ITelemetry
    Private ReadOnly _messenger As IMessenger
    ''' <summary>
    ''' Sensors whose short labels are joined into the "Sensors" payload entry.
    ''' </summary>
    Private ReadOnly _trackedSensors As List(Of SensorType)
    ''' <summary>
    ''' Items that Track adds to the payload, in this order, when the measurement contains them.
    ''' </summary>
    Private ReadOnly _trackedItems As List(Of ItemType)

    ''' <summary>
    ''' Most recently received measurement. The state-changed handler is only ever attached to this
    ''' one.
    ''' </summary>
    Private _currentMeasurement As SingleMeasurement

    Public Sub New(telemetry As ITelemetry, messenger As IMessenger)
        _trackedSensors = New List(Of SensorType) From {
            Sensors.Multi,
            Sensors.DoseDiode,
            Sensors.IonChamber,
            Sensors.DAPChamber,
            Sensors.DLPChamber,
            Sensors.Light,
            Sensors.DAPCheckPlus
        }
        _trackedItems = New List(Of ItemType) From {
            ItemTypes.TriggerLevel,
            ItemTypes.TriggerSensor,
            ItemTypes.CalibrationTitle,
            ItemTypes.ConnectionType,
            ItemTypes.MeasurementStack,
            ItemTypes.MeasurementTooShort,
            ItemTypes.PartialMeasurement,
            ItemTypes.FiltrationIsOutOfRange,
            ItemTypes.AveragekVIsOutOfRange,
            ItemTypes.SignalIsTooLow,
            ItemTypes.WasLowDoseModeUsed,
            ItemTypes.PrePulseDetectionEnabled,
            ItemTypes.PrePulseDetected,
            ItemTypes.IsFreeRun,
            ItemTypes.IsPulsed,
            ItemTypes.IsWaveTooNoisyForPulseDetection,
            ItemTypes.IsSlowRiseWaveModeEnabled,
            ItemTypes.IsWaveModeEnabled,
            ItemTypes.IsLongerThanWaveBuffer,
            ItemTypes.Modality,
            ItemTypes.IsComboModeEnabled,
            ItemTypes.RawReanalyzeIsEnabled,
            ItemTypes.RawReplayIsEnabled,
            ItemTypes.MeasurementMode
        }

        _telemetry = telemetry
        _messenger = messenger

        ' The registration lasts until Dispose unregisters this instance.
        _messenger.Register(Of CurrentMeasurementRenewed)(Me, AddressOf OnCurrentMeasurementRenewed)
    End Sub

    ''' <summary>
    ''' The order matters. The handler comes off the previous measurement before the field is
    ''' replaced; otherwise the old measurement could still trigger a report for the new one.
    ''' </summary>
    Private Sub OnCurrentMeasurementRenewed(msg As CurrentMeasurementRenewed)
        SetCurrentMeasurement(msg)
        HandleCurrentMeasurement()
    End Sub

    Private Sub SetCurrentMeasurement(message As CurrentMeasurementRenewed)
        RemoveMeasurementStateChangedHandlerOnCurrentMeasurement()
        _currentMeasurement = message.Content
    End Sub

    ''' <summary>
    ''' A message with Nothing as content leaves nothing tracked until the next message.
    ''' </summary>
    Private Sub HandleCurrentMeasurement()
        If _currentMeasurement Is Nothing Then
            Return
        End If

        ' perform action, if measurement is already analyzed and has finished state
        If _currentMeasurement.MeasurementState = Obdedex.MeasurementFramework.Measurement.MeasurementState.Finished Then
            HandleFinishedMeasurement(_currentMeasurement)
        Else ' else register state changed event handler
            ' The handler stays attached after reporting, so each later change of this measurement
            ' to Finished sends another event.
            AddHandler _currentMeasurement.MeasurementStateChanged, AddressOf OnCurrentMeasurementStateChanged
        End If
    End Sub

    Private Sub HandleFinishedMeasurement(currentMeasurement As SingleMeasurement)
        ' Dictionary.Add throws on an existing key, so every key written by the steps below must
        ' be distinct.
        Dim telemetryPayload = New Dictionary(Of String, String)()
        TrackSensorCombinations(currentMeasurement, telemetryPayload)
        TrackProfile(currentMeasurement, telemetryPayload)
        TrackDuration(currentMeasurement, telemetryPayload)
        _trackedItems.ForEach(Sub(item) Track(currentMeasurement, item, telemetryPayload))

        _telemetry.TrackEvent("Measurement Done", telemetryPayload)
    End Sub

    ''' <summary>
    ''' Ignores every transition except one to Finished. It reports _currentMeasurement rather than
    ''' sender; because the handler moves whenever a new measurement arrives, the two refer to the
    ''' same measurement.
    ''' </summary>
    Private Sub OnCurrentMeasurementStateChanged(sender As Object, e As MeasurementStateChangedEventArgs)
        If e.NewState <> Obdedex.MeasurementFramework.Measurement.MeasurementState.Finished Then
            Return
        End If

        HandleFinishedMeasurement(_currentMeasurement)
    End Sub

    Private Sub RemoveMeasurementStateChangedHandlerOnCurrentMeasurement()
        If _currentMeasurement Is Nothing Then
            Return
        End If

        RemoveHandler _currentMeasurement.MeasurementStateChanged, AddressOf OnCurrentMeasurementStateChanged
    End Sub

    ''' <summary>
    ''' Only the first item of the given type is used. The key is the type's label identifier with
    ''' every "ItemType" removed, so an identifier like "TriggerLevelItemType" gives "TriggerLevel".
    ''' Only string, Boolean and sensor-type results are written. Any other result type adds no
    ''' entry.
    ''' </summary>
    Private Shared Sub Track(currentMeasurement As SingleMeasurement, item As ItemType, telemetryPayload As Dictionary(Of String, String))
        If Not currentMeasurement.MeasurementItemCollection.ItemTypes.Contains(item) Then
            Return
        End If

        Dim measurementItem = currentMeasurement.MeasurementItemCollection.Items(item).FirstOrDefault()
        If measurementItem Is Nothing Then
            Return
        End If

        Dim itemName = measurementItem.IdentifierTriple.ItemType.LabelResource.Identifier.Replace("ItemType", "")

        If TypeOf measurementItem.Result Is ValueOfString Then
            Dim newValue = TryCast(measurementItem.Result.Data, String)
            telemetryPayload.Add(itemName, newValue)
        ElseIf TypeOf measurementItem.Result Is ValueOfBoolean Then
            telemetryPayload.Add(itemName, CType(measurementItem.Result.Data, Boolean).ToString())
        ElseIf TypeOf measurementItem.Result Is ValueOfSensorType Then
            Dim value = TryCast(measurementItem.Result.Data, SensorType)
            telemetryPayload.Add(itemName, value.LabelResource.LabelShort)
        End If
    End Sub

    ''' <summary>
    ''' Sensors in the tracked list, and the mA sensor matched by Id, contribute their short labels.
    ''' These are sorted and joined with dots, so labels "B" and "A" give "A.B" whatever their order
    ''' in the collection. If no sensor matches, no entry is added.
    ''' </summary>
    Private Sub TrackSensorCombinations(currentMeasurement As SingleMeasurement, telemetryPayload As Dictionary(Of String, String))
        Dim trackedSensorList = New List(Of String)
        ' Iterates a snapshot array, so changes to the collection during the loop do not affect
        ' it.
        For Each sensor As SensorType In currentMeasurement.MeasurementItemCollection.SensorTypes.ToArray()
            If _trackedSensors.Contains(sensor) Then
                trackedSensorList.Add(sensor.LabelResource.LabelShort)
            ElseIf Sensors.mA.Id.Equals(sensor.Id) Then
                ' Handle special case, where sensor name is variable
                trackedSensorList.Add(sensor.LabelResource.LabelShort)
            End If
        Next
        trackedSensorList.Sort()

        If trackedSensorList.Count <= 0 Then
            Return
        End If

        Dim trackedSensorString = String.Join(".", trackedSensorList)
        telemetryPayload.Add("Sensors", trackedSensorString)
    End Sub

    ''' <summary>
    ''' Checks three item types in priority order: profile name, then the deprecated file name, then
    ''' the file path. Only the first one present is used. Path.GetFileName keeps only the final
    ''' part, so "profiles\a.xml" becomes "a.xml", and a plain name passes through unchanged.
    ''' </summary>
    Private Shared Sub TrackProfile(currentMeasurement As SingleMeasurement, telemetryPayload As Dictionary(Of String, String))
        Dim measurementItem As MeasurementItem = Nothing

        If currentMeasurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.MeasurementProfileName) Then
            measurementItem = currentMeasurement.MeasurementItemCollection.Items(ItemTypes.MeasurementProfileName).FirstOrDefault()
        ElseIf currentMeasurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.DeprecatedManualProfileFileName) Then
            measurementItem = currentMeasurement.MeasurementItemCollection.Items(ItemTypes.DeprecatedManualProfileFileName).FirstOrDefault()
        ElseIf currentMeasurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.MeasurementProfileFilePath) Then
            measurementItem = currentMeasurement.MeasurementItemCollection.Items(ItemTypes.MeasurementProfileFilePath).FirstOrDefault()
        End If

        If measurementItem Is Nothing Then
            Return
        End If

        Dim profileFilename = Path.GetFileName(TryCast(measurementItem.Result.Data, String))
        telemetryPayload.Add("MeasurementProfile", profileFilename)
    End Sub

    Private Shared Sub TrackDuration(currentMeasurement As SingleMeasurement, telemetryPayload As Dictionary(Of String, String))
        If Not currentMeasurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.Duration) Then
            Return
        End If

        Dim measurementItem = currentMeasurement.MeasurementItemCollection.Items(ItemTypes.Duration).FirstOrDefault()
        If measurementItem Is Nothing Then
            Return
        End If

        Dim itemName = measurementItem.IdentifierTriple.ItemType.LabelResource.Identifier.Replace("ItemType", "")
        ' The raw duration data is turned into the payload string by the telemetry helper. The key
        ' is derived the same way as in Track.
        Dim elapsedSeconds = Obdedex.BuildingBlocks.Telemetry.Telemetry.TranslateElapsedSecondsForTracking(measurementItem.Result.Data)
        telemetryPayload.Add(itemName, elapsedSeconds)
    End Sub

#Region "IDisposable Support"
    Private _disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Runs its cleanup once. Unregistering stops further renewals. Detaching the handler stops the
    ''' current measurement from calling back into this object.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If _disposedValue Then
            Return
        End If

        If disposing Then
            _messenger.Unregister(Me)
            RemoveMeasurementStateChangedHandlerOnCurrentMeasurement()
        End If

        _disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
