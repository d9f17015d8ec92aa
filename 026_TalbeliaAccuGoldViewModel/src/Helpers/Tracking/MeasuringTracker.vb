' Reports measurement usage to a usage tracker whenever the messenger announces a renewed current
' measurement. Each message marks the "MeasurementDone" feature as used and replaces the watched
' measurement, detaching the state-change handler from the previous one first. It then processes
' the new measurement at once if it is finished, or waits for its state to become Finished.
' Processing records sensor feature usage, a done event, sensor combinations, the tube
' anode/filter pair and selected item values as events in the "Measurement" category. Disposing
' unregisters from the messenger and detaches the remaining handler.
Imports System.Globalization
Imports Obdedex.BuildingBlocks.Tracking
Imports Obdedex.BuildingBlocks.Tracking.Contract
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.Devices.AccuGold.Definitions.ItemTypes
Imports Talbelia.Devices.AccuGold.Definitions.Sensors

Namespace Helpers.Tracking

    Public Class MeasuringTracker
        Implements IDisposable

        ''' <summary>
        ''' Shared across instances and used only for trace messages about sensors.
        ''' </summary>
        Private Shared ReadOnly Log As Obdedex.LogWrapper.Logger = New Obdedex.LogWrapper.Logger

        Private Const MeasurementCategory As String = "Measurement"
        Private ReadOnly _messenger As IMessenger
        Private ReadOnly _tracker As ITrackUsage
        Private _isDisposed As Boolean
        Private _currentMeasurement As SingleMeasurement

        ''' <summary>
        ''' Sensors whose short labels are joined into one sorted "Sensors." event; the mA sensor is
        ''' reported on its own instead.
        ''' </summary>
        Private ReadOnly _trackedSensors As List(Of SensorType)
        ''' <summary>
        ''' Item types whose first item in a finished measurement is turned into an event by Track.
        ''' </summary>
        Private ReadOnly _trackedItems As List(Of ItemType)

        ''' <summary>
        ''' Uses the default messenger and the tracker currently held by TrackRegulator.
        ''' </summary>
        Public Sub New()
            Me.New(Messenger.Default, TrackRegulator.CurrentTracker)
        End Sub

        ''' <summary>
        ''' The messenger registration made here lasts until Dispose, so the instance keeps reacting
        ''' to renewed measurements until it is disposed.
        ''' </summary>
        Public Sub New(messenger As IMessenger, tracker As ITrackUsage)
            _trackedSensors = New List(Of SensorType)(New SensorType() {Multi, DoseDiode, IonChamber, Light, DAPCheckPlus})
            _trackedItems = New List(Of ItemType)(New ItemType() {TriggerLevel, TriggerSensor, CalibrationTitle, ConnectionType, MeasurementStack, MeasurementTooShort,
                                                                  PartialMeasurement, FiltrationIsOutOfRange, AveragekVIsOutOfRange, SignalIsTooLow, WasLowDoseModeUsed, PrePulseDetectionEnabled, PrePulseDetected,
                                                                  IsFreeRun, IsPulsed, IsWaveTooNoisyForPulseDetection, IsWaveModeEnabled, IsLongerThanWaveBuffer, Modality})

            Me._messenger = messenger
            Me._tracker = tracker

            _messenger.Register(Of CurrentMeasurementRenewed)(Me, AddressOf OnCurrentMeasurementRenewed)
        End Sub

        ''' <summary>
        ''' Registers one "MeasuringSensor" feature per real sensor, named by its label identifier,
        ''' plus "Measuring"/"MeasurementDone". These names must match those later passed to
        ''' SetFeatureUsed.
        ''' </summary>
        Public Sub InitializeFeatureTracking()
            For Each sensorType As SensorType In RealSensors
                Dim typename As String = String.Format(CultureInfo.InvariantCulture, "{0}", sensorType.LabelResource.Identifier)
                _tracker.FeatureTracker().RegisterFeature("MeasuringSensor", typename)
            Next
            _tracker.FeatureTracker().RegisterFeature("Measuring", "MeasurementDone")
        End Sub

        ''' <summary>
        ''' The feature is marked used on every message, even when the content is Nothing or
        ''' unfinished. The previous handler must be detached before the new measurement is handled,
        ''' or the old measurement could still trigger tracking.
        ''' </summary>
        Private Sub OnCurrentMeasurementRenewed(message As CurrentMeasurementRenewed)
            _tracker.FeatureTracker().SetFeatureUsed("Measuring", "MeasurementDone")

            SetCurrentMeasurement(message)
            HandleCurrentMeasurement()
        End Sub

        ''' <summary>
        ''' A Nothing content is ignored. An unfinished measurement gets a handler, so
        ''' HandleFinishedMeasurement runs once its state becomes Finished.
        ''' </summary>
        Private Sub HandleCurrentMeasurement()
            If _currentMeasurement IsNot Nothing Then
                If _currentMeasurement.MeasurementState = MeasurementState.Finished Then
                    HandleFinishedMeasurement(_currentMeasurement)
                Else
                    AddHandler _currentMeasurement.MeasurementStateChanged, AddressOf OnCurrentMeasurementStateChanged
                End If
            End If
        End Sub

        Private Sub SetCurrentMeasurement(message As CurrentMeasurementRenewed)
            'remove possibly remained subscription from the previous measurement
            RemoveMeasurementStateChangedHandlerOnCurrentMeasurement()
            'track the new current measurement object
            _currentMeasurement = message.Content
        End Sub

        Private Sub HandleFinishedMeasurement(currentMeasurement As SingleMeasurement)
            TrackSensorsFeature(currentMeasurement)
            _tracker.TrackEvent(MeasurementCategory, "MeasurementDone")
            TrackSensorCombinations(currentMeasurement)
            TrackAnodeFilterCombination(currentMeasurement)
            For Each itemType As ItemType In _trackedItems
                Track(currentMeasurement, itemType)
            Next
        End Sub

        ''' <summary>
        ''' Only the first item of the type is used, and the event name is its label identifier with
        ''' "ItemType" removed. A string value is appended after a dot with spaces stripped, e.g.
        ''' identifier "ModalityItemType" with value "Dental CT" gives "Modality.DentalCT". A
        ''' boolean records the name alone, whether True or False. A sensor type appends its short
        ''' label, and any other value type records nothing.
        ''' </summary>
        Private Sub Track(currentMeasurement As SingleMeasurement, item As ItemType)
            If currentMeasurement.MeasurementItemCollection.ItemTypes.Contains(item) Then
                Dim itemClone As MeasurementItem = currentMeasurement.MeasurementItemCollection.Items(item).FirstOrDefault()
                If itemClone IsNot Nothing Then
                    Dim trackerItemName As String = itemClone.IdentifierTriple.ItemType.LabelResource.Identifier
                    trackerItemName = trackerItemName.Replace("ItemType", "")
                    If TypeOf itemClone.Result Is ValueOfString Then
                        Dim valString As String = TryCast(itemClone.Result.Data, String)
                        _tracker.TrackEvent(MeasurementCategory, trackerItemName + "." + valString.Replace(" ", ""))
                    ElseIf TypeOf itemClone.Result Is ValueOfBoolean Then
                        _tracker.TrackEvent(MeasurementCategory, trackerItemName)
                    ElseIf TypeOf itemClone.Result Is ValueOfSensorType Then
                        Dim valString As SensorType = TryCast(itemClone.Result.Data, SensorType)
                        _tracker.TrackEvent(MeasurementCategory, trackerItemName + "." + valString.LabelResource.LabelShort)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Works on _currentMeasurement rather than sender; the handler is only attached to the
        ''' current measurement, because SetCurrentMeasurement detaches it from the previous one.
        ''' </summary>
        Private Sub OnCurrentMeasurementStateChanged(sender As Object, e As MeasurementStateChangedEventArgs)
            If e.NewState = MeasurementState.Finished Then
                HandleFinishedMeasurement(_currentMeasurement)
            End If
        End Sub

        ''' <summary>
        ''' Each distinct sensor type in the measurement is passed on; those outside RealSensors are
        ''' only logged.
        ''' </summary>
        Private Sub TrackSensorsFeature(currentMeasurement As SingleMeasurement)
            Dim couldSensorsOnMeasurement As SensorType() = currentMeasurement.MeasurementItemCollection.SensorTypes.ToArray()
            For Each sensor As SensorType In couldSensorsOnMeasurement
                TrackSensorType(sensor)
            Next
        End Sub

        Private Sub TrackSensorType(sensorType As SensorType)
            If RealSensors.Contains(sensorType) Then
                Dim typename As String = String.Format(CultureInfo.InvariantCulture, "{0}", sensorType.LabelResource.Identifier)
                _tracker.FeatureTracker().SetFeatureUsed("MeasuringSensor", typename)
                Log.Trace("Tracked sensor: {0}", sensorType)
            Else
                Log.Trace("Tried to track 'unreal' sensor: {0}", sensorType)
            End If
        End Sub

        Private Sub RemoveMeasurementStateChangedHandlerOnCurrentMeasurement()
            If _currentMeasurement IsNot Nothing Then
                RemoveHandler _currentMeasurement.MeasurementStateChanged, AddressOf OnCurrentMeasurementStateChanged
            End If
        End Sub

        ''' <summary>
        ''' Example: a measurement with Multi, DoseDiode and mA sensors yields one event for mA's
        ''' short label and one event joining the sorted short labels of DoseDiode and Multi with a
        ''' dot. Sorting makes the same sensor set always produce the same name. mA is matched by
        ''' Id, not by reference.
        ''' </summary>
        Private Sub TrackSensorCombinations(currentMeasurement As SingleMeasurement)
            Dim relevantSensors As New List(Of String)
            For Each sensor As SensorType In currentMeasurement.MeasurementItemCollection.SensorTypes.ToArray()
                If _trackedSensors.Contains(sensor) Then
                    relevantSensors.Add(sensor.LabelResource.LabelShort)
                ElseIf mA.Id.Equals(sensor.Id) Then
                    _tracker.TrackEvent(MeasurementCategory, "Sensors." + sensor.LabelResource.LabelShort)
                End If
            Next

            relevantSensors.Sort()
            If relevantSensors.Count > 0 Then
                Dim concatenated As String = String.Join(".", relevantSensors)
                _tracker.TrackEvent(MeasurementCategory, "Sensors." + concatenated)
            End If
        End Sub

        ''' <summary>
        ''' An event is sent only when both an anode and a filter item exist; the name joins their
        ''' values' text with an underscore, using the first item of each type.
        ''' </summary>
        Private Sub TrackAnodeFilterCombination(currentMeasurement As SingleMeasurement)
            Dim anodeMI As MeasurementItem = Nothing
            Dim filterMI As MeasurementItem = Nothing

            If currentMeasurement.MeasurementItemCollection.ItemTypes.Contains(TubeAnode) Then
                anodeMI = currentMeasurement.MeasurementItemCollection.Items(TubeAnode).FirstOrDefault()
            End If
            If currentMeasurement.MeasurementItemCollection.ItemTypes.Contains(TubeFilter) Then
                filterMI = currentMeasurement.MeasurementItemCollection.Items(TubeFilter).FirstOrDefault()
            End If

            If anodeMI IsNot Nothing AndAlso filterMI IsNot Nothing Then
                _tracker.TrackEvent(MeasurementCategory, "AnodeFilter." + anodeMI.Result.Data.ToString + "_" + filterMI.Result.Data.ToString)
            End If
        End Sub

#Region "IDisposable Support"
        ''' <summary>
        ''' Managed cleanup runs only when disposing is True, but the flag is set in both cases, so
        ''' later calls do nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _isDisposed Then
                If disposing Then
                    _messenger.Unregister(Me)
                    RemoveMeasurementStateChangedHandlerOnCurrentMeasurement()
                End If
            End If
            _isDisposed = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
