' Wraps a digitizer, created by an injected factory, behind the base device contract. On connect
' it reads the attached sensors, merges on-sensor and licensed multi-sensor calibrations, applies
' trigger, wave-mode, pre-pulse and end-of-exposure settings, and then starts measurement.
' Digitizer events for property changes, measurement-thread exceptions and the stabilization
' countdown go through DispatcherHelper before they change device state or raise notifications.
' Trigger-related setters push new settings into the digitizer and restart it, and some of them
' cascade: setting TriggerSource can force wave mode on, and turning wave mode off can reset the
' trigger source. Most members read _digitizer.RawConfiguration directly, so they need a digitizer
' created by one of the parameterised constructors.
Imports Obdedex.BuildingBlocks.Licensing.Licenses
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.AccuGold.Definitions.Exceptions
Imports Talbelia.Devices.Digitizer
Imports Talbelia.Devices.Digitizer.Exceptions
Imports Talbelia.Devices.Digitizer.MultiSensorCalibration
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading

Public Class AccuGoldDevice
    Inherits AccuGoldDeviceBase

    Private Shared ReadOnly Log As New Logger("Talbelia.Devices.AccuGoldDevice")
    ''' <summary>
    ''' Shared across all instances and set once by the shared constructor, so writing it through
    ''' DeviceTypeInternal on one instance changes it for every instance.
    ''' </summary>
    Private Shared _deviceType As DeviceType
    ''' <summary>
    ''' Only the parameterless constructor leaves this at NotConnected. Every other change goes
    ''' through InternalDeviceState so that a DeviceStateChanged event is raised.
    ''' </summary>
    Private _internalDeviceState As DeviceState = DeviceState.NotConnected

    ''' <summary>
    ''' Replaced on every CreateDigitizer call, after the previous instance has been unhooked and
    ''' disposed.
    ''' </summary>
    Private _digitizer As IDigitizer
    Private ReadOnly _digitizerFactory As IDigitizerFactory
    ''' <summary>
    ''' Built once per instance from the injected factory. It maps a trigger source and level pair
    ''' to digitizer TriggerSettings. The parameterless constructor leaves it Nothing.
    ''' </summary>
    Private ReadOnly _triggerSettingsMap As TriggerSettingsMap

    ''' <summary>
    ''' When this is Nothing, RefreshCalibrations treats the multi-sensor as inactive even if a kV
    ''' stack is attached.
    ''' </summary>
    Private WithEvents _licenseStore As IStoreLicenses
    ''' <summary>
    ''' Replaced on each connect through ActiveSensorsInternal. Whether it holds a KVStack key
    ''' decides IsMultiSensorActive, and its KVStack serial can be overwritten from the first
    ''' on-sensor calibration header.
    ''' </summary>
    Private _connectedSensorInfo As Dictionary(Of Sensor, SensorInfo)
    ''' <summary>
    ''' Nothing until the first refresh. It is reset to a new empty list on close and whenever the
    ''' multi-sensor is inactive or loses its calibration.
    ''' </summary>
    Private _multiSensorCalibrations As List(Of MultisensorCalibrationAndCorrection)
    Private _selectedMultiSensorCalibration As MultisensorCalibrationAndCorrection
    ''' <summary>
    ''' Created lazily on the first non-Nothing selection. CloseConnection does not clear it, so on
    ''' a later connect the same sensor serial can get its earlier selection back.
    ''' </summary>
    Private _multiSensorCalibrationHistory As MultisensorCalibrationHistory

    ''' <summary>
    ''' These three delegates are held in fields so that AddHandler and RemoveHandler use the same
    ''' delegate instances on each digitizer.
    ''' </summary>
    Private ReadOnly _exceptionOccurredInMeasurementThreadDelegate As New EventHandler(Of ThreadExceptionEventArgs)(AddressOf ExceptionOccurredInMeasurementThread)
    Private ReadOnly _propertyChangedDelegate As New PropertyChangedEventHandler(AddressOf DigitizerPropertyChanged)
    Private ReadOnly _stabilizationCountDownSecondsChangedDelegate As New System.EventHandler(Of IntegerEventChangedArgs)(AddressOf OnStabilizationCountDownChanged)

    ''' <summary>
    ''' ReadOnly and refilled in place by UpdateTriggerSources, so anything bound to TriggerSources
    ''' keeps the same collection object.
    ''' </summary>
    Private ReadOnly _triggerSources As New ObservableCollection(Of TriggerSource)
    Private _triggerLevels As ObservableCollection(Of TriggerLevel)
    ''' <summary>
    ''' The level and source survive reconnects. On the next connect SetOrRecoverTriggerSource and
    ''' SetSensorTriggerLevel try to restore them.
    ''' </summary>
    Private _triggerLevel As TriggerLevel = TriggerLevel.MMode
    Private _triggerSource As TriggerSource = TriggerSource.KVStack
    Private _isIonChamberWaveModeEnabled As Boolean
    Private _isPrePulseModeEnabled As Boolean
    ''' <summary>
    ''' Turned off only when the light meter becomes the trigger source. SetSensorTriggerLevel reads
    ''' it to detect a switch away from the light meter.
    ''' </summary>
    Private _isTriggerLevelEnabled As Boolean = True
    Private _isDynamicStopTriggerEnabled As Boolean = True
    Private _isDynamicStopTriggerSettingAvailable As Boolean = True
    ''' <summary>
    ''' Holds the last countdown value reported by the digitizer; 60 applies until the first event
    ''' arrives.
    ''' </summary>
    Private _stabilizationCountDownSeconds As Integer = 60
    Private _endOfExposureDelays As ObservableCollection(Of EndOfExposureDelay)
    Private _endOfExposureDelay As EndOfExposureDelay = EndOfExposureDelay.ThreeSeconds
    Private _isEndOfExposureDelaySupported As Boolean = True
    Private ReadOnly _digitizerStateTranslator As New DigitizerStateTranslator

    Public Overrides ReadOnly Property DeviceState As DeviceState
        Get
            Return _internalDeviceState
        End Get
    End Property

    Protected Overrides Property DeviceTypeInternal As DeviceType
        Get
            Return _deviceType
        End Get
        Set(value As DeviceType)
            _deviceType = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only so that outside code reads through DeviceState. The event is raised on every
    ''' assignment, even when the value is unchanged.
    ''' </summary>
    Private WriteOnly Property InternalDeviceState As DeviceState
        Set(value As DeviceState)
            _internalDeviceState = value
            OnDeviceStateChanged(Me, New DeviceStateChangedEventArgs(value))
        End Set
    End Property

    Private Shared Sub CreateDeviceType()
        _deviceType = DeviceTypes.AccuGoldUsbDevice
    End Sub

    ''' <summary>
    ''' Guarded against Nothing, so repeated calls keep the same collection. The order listed here
    ''' is the order TriggerLevels exposes.
    ''' </summary>
    Private Sub InitTriggerLevels()
        If (_triggerLevels Is Nothing) Then
            _triggerLevels = New ObservableCollection(Of TriggerLevel) From {
                TriggerLevel.AllZero,
                TriggerLevel.Sensor,
                TriggerLevel.MMode,
                TriggerLevel.Fast
            }
        End If
    End Sub

    ''' <summary>
    ''' Unlike InitTriggerLevels this replaces the collection on every call; each constructor calls
    ''' it once.
    ''' </summary>
    Private Sub InitEndOfExposureDelays()
        _endOfExposureDelays = New ObservableCollection(Of EndOfExposureDelay) From {
            EndOfExposureDelay.Minimum,
            EndOfExposureDelay.ThreeSeconds,
            EndOfExposureDelay.FiveSeconds,
            EndOfExposureDelay.EightSeconds
        }
    End Sub

    ''' <summary>
    ''' Shared constructor. Upgrades the settings, creates the device type and prepares translation dictionaries.
    ''' </summary>
    Shared Sub New()
        My.Settings.Upgrade()
        CreateDeviceType()
        ' The translations are added to the shared translator from
        ' IntegralItemTypeTranslatorFactory, so they apply process-wide and not per device
        ' instance.
        AppendWaveToIntegralTranslations()
    End Sub

    ''' <summary>
    ''' Constructor of an empty device instance. Only used for looking for an AccuGold USB device.
    ''' </summary>
    Public Sub New()
        ' Creates no digitizer, factory or trigger-settings map, and the state stays NotConnected.
        ' Members that dereference _digitizer therefore need one of the other constructors.
        InitTriggerLevels()
        InitEndOfExposureDelays()
    End Sub

    Public Sub New(deviceInfo As DeviceInfo, digitizerFactory As IDigitizerFactory)
        ' Uses DefaultTriggerSettingsMapFactory when no trigger-settings map factory is supplied.
        Me.New(deviceInfo, digitizerFactory, New DefaultTriggerSettingsMapFactory)
    End Sub

    Public Sub New(deviceInfo As DeviceInfo,
                   digitizerFactory As IDigitizerFactory,
                   triggerSettingsMapFactory As ICreateATriggerSettingsMap)
        MyBase.New(deviceInfo)
        _digitizerFactory = digitizerFactory
        _triggerSettingsMap = triggerSettingsMapFactory.Create()
        InitTriggerLevels()
        InitEndOfExposureDelays()
        ' The state is set to Created before the digitizer exists. The digitizer built below is
        ' not connected; OpenConnection replaces it with a fresh one.
        Me.InternalDeviceState = DeviceState.Created
        ResetErrorText()
        CreateDigitizer()
    End Sub

    ''' <summary>
    ''' Unhooks the old digitizer before disposing it, so late events from it no longer reach this
    ''' device. Every connection attempt therefore starts from a newly created digitizer.
    ''' </summary>
    Private Sub CreateDigitizer()
        If (_digitizer IsNot Nothing) Then
            RemoveDigitizerEventHandlers()
            _digitizer.Dispose()
        End If

        _digitizer = _digitizerFactory.CreateDigitizer()
        AddDigitizerEventHandler()
    End Sub

    Private Sub AddDigitizerEventHandler()
        AddHandler _digitizer.ExceptionOccurredInMeasurementThread, _exceptionOccurredInMeasurementThreadDelegate
        AddHandler _digitizer.PropertyChanged, _propertyChangedDelegate
        AddHandler _digitizer.StabilizationCountdownSecondsChanged, _stabilizationCountDownSecondsChangedDelegate
    End Sub

    Private Sub RemoveDigitizerEventHandlers()
        RemoveHandler _digitizer.PropertyChanged, _propertyChangedDelegate
        RemoveHandler _digitizer.ExceptionOccurredInMeasurementThread, _exceptionOccurredInMeasurementThreadDelegate
        RemoveHandler _digitizer.StabilizationCountdownSecondsChanged,
            _stabilizationCountDownSecondsChangedDelegate
    End Sub

    ''' <summary>
    ''' Attempts to create a digitizer class object and open a connection, start measurement with default Settings
    ''' </summary>
    ''' <exception cref="ConnectionException">If a digitizer connection cannot be established</exception>
    Public Overrides Sub OpenConnection()
        ' Error text is cleared before the already-connected check, so a rejected second call also
        ' wipes the earlier error text.
        ResetErrorText()

        If (ConnectionIsOpen) Then
            Throw New ConnectionException("Device is already connected!")
        End If

        ' Any failure in the connect chain ends up here, including the DigitizerException for a
        ' missing multi-sensor calibration. The digitizer is disposed, the state becomes
        ' ErrorWhileConnected, and the cause is wrapped in a ConnectionException.
        Try
            TryOpenConnectionAndStartMeasurement()
        Catch ex As Exception
            Log.Log(LogLevel.Error, "Could not connect.", ex)
            SetErrorText(ex, My.Resources.DeviceStrings.ErrorTextConnectionFail)
            CleanUpDigitizer()
            Me.InternalDeviceState = DeviceState.ErrorWhileConnected
            Throw New ConnectionException("Device connect failed", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. Sensor info must exist before calibrations are refreshed, because
    ''' RefreshCalibrations reads _connectedSensorInfo. The trigger source decided in
    ''' ApplyStandardThresholdsAndSettings is read by RefreshEndOfExposureDelay. Measurement starts
    ''' last, so it runs with the final settings.
    ''' </summary>
    Private Sub TryOpenConnectionAndStartMeasurement()
        CreateDigitizer()
        Me.InternalDeviceState = DeviceState.Connecting
        ' Always connects by device index 0.
        _digitizer.ConnectByDeviceIndex(0)
        RememberDeviceSerial()
        RefreshSensorInfo()
        RefreshCalibrations()
        RememberAgmsSensorSerial()
        ApplyStandardThresholdsAndSettings()
        RefreshEndOfExposureDelay()
        SetConnectionState(True)
        DispatcherHelper.DoEvents()
        Me.InternalDeviceState = DeviceState.Prepared
        _digitizer.StartMeasurement()
    End Sub

    Private Sub RefreshSensorInfo()
        ' ActiveSensorsInternal casts the value to Dictionary, so GetSensorList must return that
        ' concrete type.
        ActiveSensorsInternal = _digitizer.GetSensorList()
    End Sub

    Private Sub RefreshCalibrations()
        ' Or evaluates both sides. Either no KVStack entry or no license store leaves an empty
        ' calibration list and no selection, and connecting continues.
        If (Not IsMultiSensorActive() Or _licenseStore Is Nothing) Then
            SetMultisensorNotActive()
            Log.Trace("Multi-Sensor not active")
            Return
        End If

        ' The merged list is built first, then an empty list may abort the connection, and only
        ' then is a default picked from the non-empty list.
        RefreshMultiSensorCalibrations()
        StopMeasuringIfMissingMultiSensorLicense()
        ResetCurrentMultiSensorCalibration()
    End Sub

    Private Sub RefreshMultiSensorCalibrations()
        ' Only PayloadLicense entries from GoodLicenses are considered; other license types are
        ' ignored.
        Dim licensedCalibrationsAndCorrections As List(Of PayloadLicense) =
                _licenseStore.GoodLicenses.OfType(Of PayloadLicense).ToList()

        Dim headersFromLicenses As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase) =
                (New MultisensorLicenseConverter()).Convert(licensedCalibrationsAndCorrections)
        Dim headersOnSensor As IEnumerable(Of IMultisensorCalibrationHeaderVersion1) =
                _digitizer.ReadOnSensorCalibrations()
        ' Runs before the serials are read below, so the license filter uses the serial taken from
        ' the sensor's own calibration header when one exists.
        UpdateMultiSensorSerial(headersOnSensor.ToArray())

        ' Both the KVStack and Digitizer keys must exist in the sensor dictionary. The Dictionary
        ' indexer throws KeyNotFoundException otherwise, and OpenConnection turns that into a
        ' ConnectionException.
        Dim kVStackSerial As String = ConnectedSensorInfo(Sensor.KVStack).Serial
        Dim digitizerSerial As String = ConnectedSensorInfo(Sensor.Digitizer).Serial
        ' Keeps only licensed headers that match the current kV stack serial and digitizer serial
        ' before merging them with the headers stored on the sensor.
        Dim priceFilteredHeadersFromLicenses As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase) =
                (New MultisensorLicenseConverter()).Filter(headersFromLicenses, kVStackSerial, digitizerSerial)

        Dim mergedHeaders As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase) =
                MultisensorCalibrationAndCorrectionMerger.MergeBasedOnModality(
                    headersOnSensor,
                    priceFilteredHeadersFromLicenses)
        ' The setter casts to List, so MergeAndSubstitue must return a List instance.
        MultiSensorCalibrationsInternal =
            MultisensorCalibrationAndCorrectionMerger.MergeAndSubstitue(mergedHeaders)
    End Sub

    ''' <summary>
    ''' UpdateAgmsSerial is called even when there are no headers. Only the first header's
    ''' SensorSerial is used, and because of the Count check that header is never the
    ''' ElementAtOrDefault default.
    ''' </summary>
    Private Sub UpdateMultiSensorSerial(onSensorCalibrations As IEnumerable(Of IMultisensorCalibrationHeaderVersion1))
        _digitizer.UpdateAgmsSerial()

        If onSensorCalibrations.Count() > 0 Then
            Dim header As IMultisensorCalibrationAndCorrectionHeaderVersion1Base = onSensorCalibrations.ElementAtOrDefault(0)
            _connectedSensorInfo(Sensor.KVStack).Serial = header.SensorSerial
        End If
    End Sub

    ''' <summary>
    ''' Returns early as soon as at least one calibration is loaded. Otherwise the multi-sensor is
    ''' deactivated, and what happens next depends on the kV stack serial.
    ''' </summary>
    Private Sub StopMeasuringIfMissingMultiSensorLicense()
        If MultiSensorCalibrations.Count > 0 Then
            Log.Trace("Exit")
            Return
        End If

        Dim multiSensorSerial As String = _connectedSensorInfo(Sensor.KVStack).Serial
        SetMultisensorNotActive()

        ' With an empty serial the connection continues without multi-sensor support; only a known
        ' serial with no calibration aborts the connect.
        If String.IsNullOrWhiteSpace(multiSensorSerial) Then
            Log.Warn("SensorSerial for MultiSensor(kV) is empty. Sensor Deactivated.")
            Return
        End If

        ' Example: the kV stack reports a serial but the merged list is empty. The connection is
        ' closed, the error text names that serial, the state becomes ErrorWhileConnected, and the
        ' throw unwinds into the OpenConnection catch.
        CloseForMissingMultiSensorLicense(multiSensorSerial)
        Throw New DigitizerException("Missing calibration")
    End Sub

    ''' <summary>
    ''' CloseConnection sets NotConnected, so the state must be set to ErrorWhileConnected
    ''' afterwards for the error to remain visible.
    ''' </summary>
    Private Sub CloseForMissingMultiSensorLicense(sensorSerial As String)
        CloseConnection()
        SetErrorText(String.Format(My.Resources.DeviceStrings.ErrorTextNoMSCalibration, sensorSerial))
        Me.InternalDeviceState = DeviceState.ErrorWhileConnected
    End Sub

    Private Sub ResetCurrentMultiSensorCalibration()
        ' Assigning through the property routes the choice through
        ' ChangeSelectedMultiSensorCalibration, which pushes its coefficients and correction into
        ' the digitizer.
        SelectedMultiSensorCalibration = PickStandardMultiSensorCalibration()
    End Sub

    ''' <summary>
    ''' The setting is saved only when the serial changed, so reconnecting to the same device does
    ''' not rewrite the settings file.
    ''' </summary>
    Private Sub RememberDeviceSerial()
        Dim serial As String = _digitizer.RawConfiguration.SensorIdentification.DigitizerInfo.TypeAndSerial
        If (serial <> My.Settings.LastDeviceSerial) Then
            My.Settings.LastDeviceSerial = serial
            My.Settings.Save()
        End If
    End Sub

    Private Sub RememberAgmsSensorSerial()
        ' Nothing is stored when no KV identification is present. When it is present, its Type
        ' value is stored under LastAgmsSerial.
        If (_digitizer.RawConfiguration.SensorIdentification.KV IsNot Nothing) Then
            Dim serial As String = _digitizer.RawConfiguration.SensorIdentification.KV.Type
            If (serial <> My.Settings.LastAgmsSerial) Then
                My.Settings.LastAgmsSerial = serial
                My.Settings.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The digitizer is disposed but the field is not set to Nothing. Setting
    ''' SelectedMultiSensorCalibration to Nothing skips the history update, so the remembered choice
    ''' survives for the next connect.
    ''' </summary>
    Public Overrides Sub CloseConnection()
        CleanUpDigitizer()
        SetConnectionState(False)
        Me.InternalDeviceState = DeviceState.NotConnected
        MultiSensorCalibrationsInternal = New List(Of MultisensorCalibrationAndCorrection)
        SelectedMultiSensorCalibration = Nothing
        DispatcherHelper.DispatchInvokeIfNecessary(Sub() OnPropertyChanged(CanChangeMultiSensorCalibrationPN))
    End Sub

    ''' <summary>
    ''' Raised on the digitizer's measurement thread and marshalled through the dispatcher before
    ''' any device state changes.
    ''' </summary>
    Private Sub ExceptionOccurredInMeasurementThread(sender As Object, e As ThreadExceptionEventArgs)
        DispatcherHelper.DispatchInvokeIfNecessary(Sub() HandleDigitizerThreadException(e.Exception))
    End Sub

    ''' <summary>
    ''' The connection is closed first and the error state set afterwards, so the final state is
    ''' ErrorWhileConnected and not the NotConnected that CloseConnection leaves.
    ''' </summary>
    Private Sub HandleDigitizerThreadException(e As Exception)
        CloseConnection()
        SetErrorText(e, My.Resources.DeviceStrings.ErrorTextLoopError)
        Me.InternalDeviceState = DeviceState.ErrorWhileConnected
    End Sub

    Private Sub DigitizerPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        DispatcherHelper.DispatchInvokeIfNecessary(Sub() HandleDigitizerEvents(e.PropertyName))
    End Sub

    ''' <summary>
    ''' Handles all Digitizer Public Properties which is an event.
    ''' </summary>
    ''' <param name="eventName">PropertyChange Name</param>
    ''' <remarks>AutoUpdate</remarks>
    Private Sub HandleDigitizerEvents(eventName As String)
        ' Names are matched with NameOf, so they follow renames of the digitizer members.
        ' MeasurementState is deliberately a no-op, and any other property name is ignored.
        Select Case eventName
            Case NameOf(_digitizer.CurrentMeasurement)
                OnCurrentMeasurementChangedEvent()
            Case NameOf(_digitizer.DigitizerState)
                OnDigitizerStateChangedEvent()
            Case NameOf(_digitizer.MeasurementState)
                'Do Stuff on/off. Event is already fired.
        End Select
    End Sub

    ''' <summary>
    ''' Activate everything that is related to the CurrrentMeasurement Event fired inby the Digitizer.
    ''' </summary>
    Private Sub OnCurrentMeasurementChangedEvent()
        ' Copies the digitizer's measurement into the base CurrentMeasurement before announcing
        ' it, so handlers of the renewed event see the new value.
        CurrentMeasurement = _digitizer.CurrentMeasurement
        OnCurrentMeasurementRenewed(Me, New EventArgs)
    End Sub

    Private Sub OnDigitizerStateChangedEvent()
        ' Measurement_VariableExposure is used when there is no digitizer; the translator turns
        ' whichever state applies into a DeviceState.
        Dim digitizerState As DigitizerState = DigitizerState.Measurement_VariableExposure
        If (_digitizer IsNot Nothing) Then
            digitizerState = _digitizer.DigitizerState
        End If
        Dim newDeviceState As DeviceState = _digitizerStateTranslator.TranslateDigitizerStateToDeviceState(
            digitizerState)
        Me.InternalDeviceState = newDeviceState
        ' CanChangeMultiSensorCalibration depends on the digitizer state through
        ' CanChangeTriggerSettings, so it is re-announced on every state change.
        DispatcherHelper.DispatchInvokeIfNecessary(Sub() OnPropertyChanged(CanChangeMultiSensorCalibrationPN))
        Log.Trace("Exit")
    End Sub

    ''' <summary>
    ''' Failures are logged and swallowed, so close, error and dispose paths always run to
    ''' completion. The _digitizer reference is kept either way.
    ''' </summary>
    Private Sub CleanUpDigitizer()
        Try
            If (_digitizer IsNot Nothing) Then
                RemoveDigitizerEventHandlers()
                _digitizer.Dispose()
            End If
        Catch ex As Exception
            Log.Warn("CleanUp failed", ex)
        End Try
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)
        CleanUpDigitizer()
    End Sub

    Private Sub SetMultisensorNotActive()
        MultiSensorCalibrationsInternal = New List(Of MultisensorCalibrationAndCorrection)
        SelectedMultiSensorCalibration = Nothing
    End Sub

    ''' <summary>
    ''' True only after sensor info has been loaded and it contains a KVStack entry.
    ''' </summary>
    Private Function IsMultiSensorActive() As Boolean
        If (_connectedSensorInfo IsNot Nothing) Then
            Return _connectedSensorInfo.ContainsKey(Sensor.KVStack)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Picks the standard multi-sensor calibration for the connected multi-sensor.
    ''' </summary>
    Private Function PickStandardMultiSensorCalibration() As MultisensorCalibrationAndCorrection
        ' Precedence: an empty serial gives an empty calibration; otherwise a match in the history
        ' for this serial within the current list wins; otherwise StandardCalibrationPicker
        ' chooses the default.
        Dim sensorSerial As String = ConnectedSensorInfo(Sensor.KVStack).Serial

        If (String.IsNullOrWhiteSpace(sensorSerial)) Then
            Log.Warn("Multi Sensor serial is empty. Empty Calibration used.")
            ' This calibration wraps a new empty KVStackCalibration and is not taken from
            ' _multiSensorCalibrations.
            Return New MultisensorCalibrationAndCorrection(New KVStackCalibration())
        End If

        If (_multiSensorCalibrationHistory IsNot Nothing AndAlso
                _multiSensorCalibrationHistory.ContainsSensorCalibration(sensorSerial, _multiSensorCalibrations)) Then
            Return _multiSensorCalibrationHistory.GetSensorCalibration(sensorSerial, _multiSensorCalibrations)
        End If

        Dim picker As New StandardCalibrationPicker(_multiSensorCalibrations)
        Return picker.PickDefault()
    End Function

    ''' <summary>
    ''' A non-Nothing calibration is rejected while changes are not allowed. Nothing is always
    ''' accepted, which lets CloseConnection clear the selection during an exposure.
    ''' </summary>
    Private Sub ChangeSelectedMultiSensorCalibration(newCalibration As MultisensorCalibrationAndCorrection)
        If (Not CanChangeMultiSensorCalibration And newCalibration IsNot Nothing) Then
            Throw New DigitizerException("Changing the multi-sensor calibration and correction is not allowed during an exposure!")
        End If

        If (newCalibration IsNot Nothing) Then
            ' Order matters: AdjustEndOfExposureDelayToModality compares against
            ' _selectedMultiSensorCalibration, so it must run before the field is overwritten
            ' below.
            UpdateMultisensorCalibrationHistory(newCalibration)
            ApplyKiloVoltCoefficients(newCalibration.Calibration)
            ApplyMultisensorCorrection(newCalibration.Correction)
            AdjustEndOfExposureDelayToModality(newCalibration)
        End If
        _selectedMultiSensorCalibration = newCalibration
        DispatcherHelper.DispatchInvokeIfNecessary(Sub() OnPropertyChanged(SelectedMultiSensorCalibrationPN))
    End Sub

    Private Sub UpdateMultisensorCalibrationHistory(newCalibration As MultisensorCalibrationAndCorrection)
        If (_multiSensorCalibrationHistory Is Nothing) Then
            _multiSensorCalibrationHistory = New MultisensorCalibrationHistory
        End If
        _multiSensorCalibrationHistory.Update(newCalibration, ConnectedSensorInfo(Sensor.KVStack).Serial)
    End Sub

    Private Sub ApplyKiloVoltCoefficients(kvStackCalibration As IKVStackCalibration)
        _digitizer.ApplykVStackCalibration(kvStackCalibration)
    End Sub

    Private Sub ApplyMultisensorCorrection(multiSensorCorrection As IMultisensorCorrectionBase)
        _digitizer.ApplyMultisensorCorrection(multiSensorCorrection)
    End Sub

    Private Sub AdjustEndOfExposureDelayToModality(newCalibration As MultisensorCalibrationAndCorrection)
        ' Acts only on an actual switch to a different Mammo calibration object; re-selecting the
        ' current object leaves the delay alone.
        If (newCalibration IsNot _selectedMultiSensorCalibration AndAlso
                newCalibration IsNot Nothing AndAlso
                newCalibration.Modality = Modality.Mammo) Then
            EnsureEndOfExposureDelayForMammo()
        End If
    End Sub

    Private Sub EnsureEndOfExposureDelayForMammo()
        ' For Mammo the 0.2-second Minimum is raised to ThreeSeconds through the property, which
        ' also pushes the value to the digitizer. Longer delays are kept.
        If (_endOfExposureDelay = EndOfExposureDelay.Minimum) Then
            EndOfExposureDelay = EndOfExposureDelay.ThreeSeconds
        End If
    End Sub

    ''' <summary>
    ''' The order matters: the source list must be filled before a source is chosen, the trigger
    ''' level and dynamic-stop availability depend on the chosen source, and pre-pulse depends on
    ''' the multi-sensor state set earlier.
    ''' </summary>
    Private Sub ApplyStandardThresholdsAndSettings()
        UpdateTriggerSources()
        SetOrRecoverTriggerSource()
        SetTriggerLevel()
        SetOrRecoverDynamicStopTriggerSettingAvailability()
        SetStandardWaveModeAndAvailability()
        SetOrRecoverPrePulseModeAndAvailability()
        SetEndOfExposureDelayAvailability()
    End Sub

    ''' <summary>
    ''' Rebuilds the offered sources from the raw configuration and raises one notification at the
    ''' end. Either light meter channel adds only LightmeterChannel1.
    ''' </summary>
    Friend Sub UpdateTriggerSources()
        _triggerSources.Clear()

        If _digitizer.RawConfiguration.IsSensorRelevant(Sensor.KVStack) Then
            _triggerSources.Add(TriggerSource.KVStack)
        End If

        If CanPossiblyTriggerOnIonChamber() Then
            _triggerSources.Add(TriggerSource.IonChamber)
        End If

        If (_digitizer.RawConfiguration.IsSensorRelevant(Sensor.Clamp)) Then
            _triggerSources.Add(TriggerSource.ClampMeter)
        End If

        If (_digitizer.RawConfiguration.IsSensorRelevant(Sensor.DoseDiode)) Then
            _triggerSources.Add(TriggerSource.DoseDiode)
        End If

        If (_digitizer.RawConfiguration.IsSensorRelevant(Sensor.Lightmeter) OrElse
                _digitizer.RawConfiguration.IsSensorRelevant(Sensor.Lightmeter2)) Then
            _triggerSources.Add(TriggerSource.LightmeterChannel1)
        End If

        If (_digitizer.RawConfiguration.IsSensorRelevant(Sensor.External)) Then
            _triggerSources.Add(TriggerSource.ExternalTrigger)
        End If
        OnPropertyChanged(TriggerSourcesPN)
    End Sub

    Private Function CanPossiblyTriggerOnIonChamber() As Boolean
        ' The ion chamber is offered only when it is relevant and either it is the only trigger
        ' sensor or a standard chamber is connected. Example: an ion chamber plus a kV stack gives
        ' a count of 2, so with no standard chamber it is not offered.
        Return _digitizer.RawConfiguration.IsSensorRelevant(Sensor.IonizationChamber) _
                And (_digitizer.RawConfiguration.CountOfTriggerSensorsPresent = 1 _
                Or _digitizer.RawConfiguration.IsStandardChamberConnected)
    End Function

    Private Sub SetOrRecoverTriggerSource()
        ' The earlier choice is kept if it is still offered; otherwise a default is picked by
        ' priority.
        If _triggerSources.Contains(_triggerSource) Then
            RestoreTriggerIfPossible()
        Else
            SetStandardTrigger()
        End If
    End Sub

    Private Sub RestoreTriggerIfPossible()
        ' Restoring the ion chamber needs a stricter check than the others; every other offered
        ' source is simply reassigned through the setter.
        If (_triggerSource = TriggerSource.IonChamber) Then
            RestoreTriggerToIonChamber()
        Else
            ' just restore
            TriggerSource = _triggerSource
        End If
    End Sub

    Private Sub RestoreTriggerToIonChamber()
        If CanRestoreTriggerToIonChamber() Then
            ' just restore; even in 1sensor case, when directly connected to digi, 
            ' if there is also oneChamberTab/dedicatedDDM self, we can do IC trigger
            TriggerSource = _triggerSource
        Else
            SetStandardTrigger()
        End If
    End Sub

    Private Function CanRestoreTriggerToIonChamber() As Boolean
        ' Restoring the ion chamber is allowed when it is the only sensor present or a standard
        ' chamber is connected; otherwise the priority default applies.
        Dim isOnlyOneSensorConnected As Boolean = _digitizer.RawConfiguration.IsOnlyThisSensorPresent(Sensor.IonizationChamber)
        Dim isStandardChamberConnected As Boolean = _digitizer.RawConfiguration.IsStandardChamberConnected
        Return isOnlyOneSensorConnected Or isStandardChamberConnected
    End Function

    ''' <summary>
    ''' Priority order: KVStack, then IonChamber (only while wave mode is active in the raw
    ''' configuration), then ClampMeter, DoseDiode, LightmeterChannel1 and ExternalTrigger. Example:
    ''' with IonChamber and DoseDiode offered and wave mode inactive, DoseDiode is chosen. If
    ''' nothing is offered the setter is not called.
    ''' </summary>
    Private Sub SetStandardTrigger()

        If (_triggerSources.Contains(TriggerSource.KVStack)) Then
            TriggerSource = TriggerSource.KVStack
        ElseIf (_triggerSources.Contains(TriggerSource.IonChamber) And _digitizer.RawConfiguration.IsWaveModeActive) Then
            TriggerSource = TriggerSource.IonChamber
        ElseIf (_triggerSources.Contains(TriggerSource.ClampMeter)) Then
            TriggerSource = TriggerSource.ClampMeter
        ElseIf (_triggerSources.Contains(TriggerSource.DoseDiode)) Then
            TriggerSource = TriggerSource.DoseDiode
        ElseIf (_triggerSources.Contains(TriggerSource.LightmeterChannel1)) Then
            TriggerSource = TriggerSource.LightmeterChannel1
        ElseIf (_triggerSources.Contains(TriggerSource.ExternalTrigger)) Then
            TriggerSource = TriggerSource.ExternalTrigger
        End If
    End Sub

    Private Sub SetTriggerLevel()
        ' A light meter trigger disables level selection and forces AllZero; every other source
        ' goes through SetSensorTriggerLevel.
        If (TriggerSource = TriggerSource.LightmeterChannel1) Then
            SetLightSensorTriggerLevel()
        Else
            SetSensorTriggerLevel()
        End If
    End Sub

    Private Sub SetLightSensorTriggerLevel()
        IsTriggerLevelEnabledInternal = False
        TriggerLevel = TriggerLevel.AllZero
    End Sub

    Private Sub SetSensorTriggerLevel()
        ' A disabled level with a non-light source means the previous source was the light meter.
        ' The level then becomes MMode instead of keeping AllZero. Example: switching from the
        ' light meter to the kV stack turns AllZero into MMode and re-enables selection.
        If (WasLightSensorActive()) Then
            IsTriggerLevelEnabledInternal = True
            TriggerLevel = TriggerLevel.MMode
        Else
            IsTriggerLevelEnabledInternal = True
            ' Reassigns the stored level through the setter, so the trigger settings are remapped
            ' and the digitizer restarted.
            TriggerLevel = _triggerLevel
        End If
    End Sub

    Private Function WasLightSensorActive() As Boolean
        Return Not IsTriggerLevelEnabled And TriggerSource <> TriggerSource.LightmeterChannel1
    End Function

    Private Sub SetOrRecoverDynamicStopTriggerSettingAvailability()
        ' For DoseDiode, IonChamber and ClampMeter the user setting is kept. For every other
        ' source dynamic stop is forced on and the setting is hidden. The flag is written into
        ' TriggerSettings after MapTriggerSettings replaced them, so it is not lost.
        If (_triggerSource = TriggerSource.DoseDiode Or
            _triggerSource = TriggerSource.IonChamber Or
            _triggerSource = TriggerSource.ClampMeter _
            ) Then
            ' still user setting
            _isDynamicStopTriggerSettingAvailable = True
        Else
            ' hardcoded by firmware
            _isDynamicStopTriggerEnabled = True
            _isDynamicStopTriggerSettingAvailable = False
        End If

        _digitizer.TriggerSettings.IsDynamicStopTriggerEnabled = _isDynamicStopTriggerEnabled
        OnPropertyChanged(IsDynamicStopTriggerSettingAvailablePN)
        OnPropertyChanged(IsDynamicStopTriggerEnabledPN)

    End Sub

    Private Sub SetStandardWaveModeAndAvailability()
        ' Raised first so that views refresh the connection and support flags before the wave-mode
        ' value changes.
        OnPropertyChanged(IsIonChamberConnectedPN)
        OnPropertyChanged(IsIonChamberWaveModeSupportedPN)

        ' Wave mode is forced off when the chamber is not connected or is not wave-mode
        ' capable.
        If Not IsIonChamberWaveModeSupported Then
            IsIonChamberWaveModeEnabled = False
        Else
            ' The self-assignment runs the setter, which remaps chamber settings, restarts the
            ' digitizer and may reset the trigger source.
            IsIonChamberWaveModeEnabled = IsIonChamberWaveModeEnabled
        End If
    End Sub

    ''' <summary>
    ''' Specifies if the TriggerSettings can be changed at the moment.
    ''' </summary>
    ''' <value>
    ''' <c>true</c> if the trigger settings can be changed.; otherwise, <c>false</c>.
    ''' </value>
    Public Overrides ReadOnly Property CanChangeTriggerSettings As Boolean
        Get
            ' Only the stable and variable exposure states block changes; every other state allows
            ' them. This reads _digitizer without a Nothing check.
            Dim currentDigitizerState As DigitizerState = _digitizer.DigitizerState
            Select Case currentDigitizerState
                Case DigitizerState.Measurement_StableExposure,
                     DigitizerState.Measurement_VariableExposure
                    Return False
                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public Overrides Property IsIonChamberWaveModeEnabled As Boolean
        Get
            Return _isIonChamberWaveModeEnabled
        End Get
        Set(value As Boolean)
            _isIonChamberWaveModeEnabled = value

            ' ChamberSettingsMapper turns the flag into chamber settings, and the restart applies
            ' them. Only after that can ResetTriggerIfNecessary move the trigger off the ion
            ' chamber.
            _digitizer.ChamberSettings = ChamberSettingsMapper.Map(value)
            _digitizer.Restart()
            OnPropertyChanged(IsIonChamberWaveModeEnabledPN)

            ResetTriggerIfNecessary()
        End Set
    End Property

    Private Sub SetOrRecoverPrePulseModeAndAvailability()
        ' Without a multi-sensor, pre-pulse is forced off. Otherwise the earlier value is
        ' reapplied to the newly created digitizer.
        If (IsMultiSensorActive() = False) Then
            ' not available
            IsPrePulseModeEnabled = False
        End If

        _digitizer.IsPrePulseModeEnabled = IsPrePulseModeEnabled
        OnPropertyChanged(IsPrePulseModeAvailablePN)
    End Sub

    Private Sub SetEndOfExposureDelayAvailability()
        ' Any light meter channel makes the end-of-exposure delay unsupported.
        If (_digitizer.RawConfiguration.IsSensorRelevant(Sensor.Lightmeter) OrElse
                _digitizer.RawConfiguration.IsSensorRelevant(Sensor.Lightmeter2)) Then
            _isEndOfExposureDelaySupported = False
        Else
            _isEndOfExposureDelaySupported = True
        End If
        OnPropertyChanged(IsEndOfExposureDelaySupportedPN)
    End Sub

    Private Sub RefreshEndOfExposureDelay()
        ' A light meter trigger uses the digitizer's dedicated light delay and does not touch
        ' _endOfExposureDelay, so the user's choice is kept for later sources.
        If (_triggerSource = TriggerSource.LightmeterChannel1) Then
            _digitizer.SetEndOfExposureDelayForLightMeasurement()
        Else
            MapDelayToDigitizer(_endOfExposureDelay)
            OnPropertyChanged(EndOfExposureDelayPN)
        End If
    End Sub

    Public Overrides Property IsPrePulseModeEnabled As Boolean
        Get
            Return _isPrePulseModeEnabled
        End Get
        Set(value As Boolean)
            _isPrePulseModeEnabled = value
            ' Needs a digitizer. During connect, SetOrRecoverPrePulseModeAndAvailability writes
            ' this value again.
            _digitizer.IsPrePulseModeEnabled = value
            OnPropertyChanged(IsPrePulseModeEnabledPN)
        End Set
    End Property

    Public Overrides ReadOnly Property IsPrePulseModeAvailable As Boolean
        Get
            Return IsMultiSensorActive()
        End Get
    End Property

    Private Sub ResetTriggerIfNecessary()
        If IsTriggerResetNecessary() Then
            ResetTriggerToAgmsOrDd()
        End If
    End Sub

    Private Function IsTriggerResetNecessary() As Boolean
        ' Example: wave mode off, two trigger sensors present and the ion chamber as source gives
        ' True, so the source is moved away from the ion chamber.
        Return Not _isIonChamberWaveModeEnabled And
                _digitizer.RawConfiguration.CountOfTriggerSensorsPresent > 1 And
                TriggerSource = TriggerSource.IonChamber
    End Function

    ''' <summary>
    ''' Prefers KVStack over DoseDiode. If neither is offered the source stays unchanged, but the
    ''' reset event is still raised with it.
    ''' </summary>
    Private Sub ResetTriggerToAgmsOrDd()
        If (_triggerSources.Contains(TriggerSource.KVStack)) Then
            TriggerSource = TriggerSource.KVStack
        ElseIf (_triggerSources.Contains(TriggerSource.DoseDiode)) Then
            TriggerSource = TriggerSource.DoseDiode
        End If
        RaiseTriggerSourceWasReset(TriggerSource)
    End Sub

    Public Overrides ReadOnly Property IsIonChamberConnected As Boolean
        Get
            Return IsSensorConnected(Sensor.IonizationChamber)
        End Get
    End Property

    Public Overrides ReadOnly Property IsClampConnected As Boolean
        Get
            Return IsSensorConnected(Sensor.ClampMeter)
        End Get
    End Property

    Public Overrides ReadOnly Property IsDoseDiodeConnected As Boolean
        Get
            Return IsSensorConnected(Sensor.DoseDiode)
        End Get
    End Property

    Public Overrides ReadOnly Property IsMultiConnected As Boolean
        Get
            Return IsSensorConnected(Sensor.KVStack)
        End Get
    End Property

    Public Overrides ReadOnly Property IsLightmeterConnected As Boolean
        Get
            Return IsSensorConnected(Sensor.Lightmeter) OrElse
                    IsSensorConnected(Sensor.Lightmeter2)
        End Get
    End Property

    Public Overrides ReadOnly Property IsIonChamberWaveModeSupported As Boolean
        Get
            ' Wave mode needs both a relevant ion chamber and a standard chamber;
            ' SetStandardWaveModeAndAvailability forces it off otherwise.
            Return IsSensorConnected(Sensor.IonizationChamber) AndAlso _digitizer.RawConfiguration.IsStandardChamberConnected
        End Get
    End Property

    Public Overrides Property TriggerLevel As TriggerLevel
        Get
            Return _triggerLevel
        End Get
        Set(value As TriggerLevel)
            ' Every assignment remaps the settings and restarts the digitizer, even when the value
            ' is unchanged.
            _triggerLevel = value
            MapTriggerSettings()
            OnPropertyChanged(TriggerLevelPN)
        End Set
    End Property

    Private Sub MapTriggerSettings()
        ' Looks up the settings for the current source and level pair. Dynamic stop is then
        ' reapplied to the new settings, and the restart comes last so the digitizer runs with
        ' both.
        _digitizer.TriggerSettings = _triggerSettingsMap.GetTriggerSettings(_triggerSource, _triggerLevel)
        SetOrRecoverDynamicStopTriggerSettingAvailability()
        _digitizer.Restart()
    End Sub

    Public Overrides ReadOnly Property IsTriggerLevelEnabled As Boolean
        Get
            Return _isTriggerLevelEnabled
        End Get
    End Property

    Private WriteOnly Property IsTriggerLevelEnabledInternal As Boolean
        Set(value As Boolean)
            ' Raises a notification only on an actual change.
            If (value = _isTriggerLevelEnabled) Then
                Return
            End If
            _isTriggerLevelEnabled = value
            OnPropertyChanged(IsTriggerLevelEnabledPN)
        End Set
    End Property

    Public Overrides ReadOnly Property TriggerLevels As ObservableCollection(Of TriggerLevel)
        Get
            Return _triggerLevels
        End Get
    End Property

    Public Overrides Property TriggerSource As TriggerSource
        Get
            Return _triggerSource
        End Get
        Set(value As TriggerSource)
            ' The source is stored and mapped before the wave-mode check, because
            ' NeedsToResetToWaveMode reads TriggerSource.
            _triggerSource = value
            MapTriggerSettings()
            OnPropertyChanged(TriggerSourcePN)

            ResetToWaveModeIfNecessary()
        End Set
    End Property

    Private Sub ResetToWaveModeIfNecessary()
        If NeedsToResetToWaveMode() Then
            ' Going through the setter remaps, restarts and calls ResetTriggerIfNecessary, which
            ' then does nothing because wave mode is on.
            IsIonChamberWaveModeEnabled = True
            RaiseWaveModeWasReset(IsIonChamberWaveModeEnabled)
        End If
    End Sub

    Private Function NeedsToResetToWaveMode() As Boolean
        ' Example: a standard chamber plus a kV stack gives two trigger sensors. With the ion
        ' chamber as source and wave mode off this returns True, so wave mode is switched on.
        If (_digitizer.RawConfiguration.IsStandardChamberConnected _
                And _digitizer.RawConfiguration.CountOfTriggerSensorsPresent > 1) Then
            Return (TriggerSource = TriggerSource.IonChamber And (Not IsIonChamberWaveModeEnabled))
        End If

        Return False
    End Function

    Public Overrides ReadOnly Property TriggerSources As ObservableCollection(Of TriggerSource)
        Get
            Return _triggerSources
        End Get
    End Property

    Private Shared Sub AppendWaveToIntegralTranslations()
        ' Registers DoseRateWave as integrating to Dose in Gray, and CurrentWave as integrating to
        ' Current in ampere-seconds.
        With IntegralItemTypeTranslatorFactory.IntegralItemTypeTranslator
            .Add(ItemTypes.DoseRateWave, ItemTypes.Dose, StandardUnits.Gray)
            .Add(ItemTypes.CurrentWave, ItemTypes.Current, UnitDefinitions.AmpereSecond)
        End With
    End Sub

    ''' <summary>
    ''' Cancel Stabization
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CancelStabilization()
        _digitizer.CancelStabilization()
    End Sub

    ''' <summary>
    ''' Uses the asynchronous dispatch, so the field and its notification are updated later on the
    ''' dispatcher, not before this handler returns.
    ''' </summary>
    Public Sub OnStabilizationCountDownChanged(sender As Object, e As IntegerEventChangedArgs)
        DispatcherHelper.DispatchAsyncIfNecessary(
            Sub()
                _stabilizationCountDownSeconds = e.Value
                OnPropertyChanged(StabilizationCountDownSecondsPN)
            End Sub
        )
    End Sub

    Public Overrides ReadOnly Property EndOfExposureDelays As ObservableCollection(Of EndOfExposureDelay)
        Get
            Return _endOfExposureDelays
        End Get
    End Property

    Public Overrides Property EndOfExposureDelay As EndOfExposureDelay
        Get
            Return _endOfExposureDelay
        End Get
        Set(value As EndOfExposureDelay)
            ' Stored even when a light meter trigger is active; in that case
            ' RefreshEndOfExposureDelay on the next connect does not apply it.
            _endOfExposureDelay = value
            MapDelayToDigitizer(_endOfExposureDelay)
            OnPropertyChanged(EndOfExposureDelayPN)
        End Set
    End Property

    Private Sub MapDelayToDigitizer(ByVal newEndOfExposureDelay As EndOfExposureDelay)
        ' Minimum maps to 0.2 seconds and the others to 3, 5 and 8 seconds. Any other enum value
        ' leaves the digitizer unchanged.
        Select Case newEndOfExposureDelay
            Case EndOfExposureDelay.Minimum
                _digitizer.SetEndOfExposureDelaySeconds(0.2)
            Case EndOfExposureDelay.ThreeSeconds
                _digitizer.SetEndOfExposureDelaySeconds(3)
            Case EndOfExposureDelay.FiveSeconds
                _digitizer.SetEndOfExposureDelaySeconds(5)
            Case EndOfExposureDelay.EightSeconds
                _digitizer.SetEndOfExposureDelaySeconds(8)
        End Select
    End Sub

    ''' <summary>
    ''' Returns False when there is no digitizer or raw configuration, so the Is...Connected
    ''' properties can be read before connecting.
    ''' </summary>
    Private Function IsSensorConnected(currentSensor As Sensor) As Boolean
        If (_digitizer IsNot Nothing AndAlso
                _digitizer.RawConfiguration IsNot Nothing) Then
            Return (_digitizer.RawConfiguration.IsSensorRelevant(currentSensor))
        End If
        Return False
    End Function

    Public Overrides ReadOnly Property IsEndOfExposureDelaySupported As Boolean
        Get
            Return _isEndOfExposureDelaySupported
        End Get
    End Property

    Public Overrides ReadOnly Property IsDynamicStopTriggerSettingAvailable As Boolean
        Get
            Return _isDynamicStopTriggerSettingAvailable
        End Get
    End Property

    ''' <inheritdoc />
    Public Overrides Function ReadAgdmSerial() As String
        Dim serial As String

        Try
            ' An open connection supplies the serial from the live configuration. Otherwise a
            ' temporary digitizer reads it from the device. Any exception is wrapped in
            ' ReadAgdmException, and an empty result raises one as well.
            If ConnectionIsOpen Then
                ' reuse already established connection
                serial = _digitizer.RawConfiguration.SensorIdentification.DigitizerInfo.TypeAndSerial
            Else
                ' Establish a new connection to the device
                serial = ReadAgdmSerialFromDevice()
            End If
        Catch e As Exception
            Throw New ReadAgdmException("Failed to read serial", e)
        End Try

        If String.IsNullOrWhiteSpace(serial) Then
            Throw New ReadAgdmException()
        End If

        serial = EnsureCorrectAgdmSerialFormat(serial)

        Return serial
    End Function

    Private Function ReadAgdmSerialFromDevice() As String
        ' Uses the standard raw configuration and an AgDigitizer that is separate from _digitizer
        ' and the factory. It reads device index 0 and is disposed in Finally even when the read
        ' throws.
        Dim digitizerConfiguration As DigitizerRawConfiguration = CType(DigitizerRawConfigurationFactory.CreateStandard(), DigitizerRawConfiguration)
        Dim digitizer = New AgDigitizer(digitizerConfiguration)

        Dim serial As String = Nothing
        Try
            serial = digitizer.ReadAgdmSerial(0)
        Finally
            digitizer.Dispose()
        End Try

        Return serial
    End Function

    ''' <summary>
    ''' Replaces every dot with a dash; for example "X.1.2" becomes "X-1-2". A serial without dots
    ''' is returned unchanged.
    ''' </summary>
    Private Function EnsureCorrectAgdmSerialFormat(serial As String) As String
        ' Check documentation to see why we need an AGDM-serial with dashes here.
        serial = serial.Replace(".", "-")
        Return serial
    End Function

    Public Overrides Property LicenseStore As IStoreLicenses
        Get
            Return _licenseStore
        End Get
        Set(value As IStoreLicenses)
            ' Only stored here; it takes effect on the next OpenConnection through
            ' RefreshCalibrations.
            _licenseStore = value
        End Set
    End Property

    Public Overrides ReadOnly Property MultiSensorCalibrations As IEnumerable(Of MultisensorCalibrationAndCorrection)
        Get
            ' Nothing before the first connect; an empty list after close or when the multi-sensor
            ' is inactive.
            Return _multiSensorCalibrations
        End Get
    End Property

    Private WriteOnly Property MultiSensorCalibrationsInternal As IEnumerable(Of MultisensorCalibrationAndCorrection)
        Set(value As IEnumerable(Of MultisensorCalibrationAndCorrection))
            ' The cast requires a List, or Nothing.
            _multiSensorCalibrations = CType(value, List(Of MultisensorCalibrationAndCorrection))
            DispatcherHelper.DispatchInvokeIfNecessary(Sub() OnPropertyChanged(MultiSensorCalibrationsPN))
        End Set
    End Property

    Public Overrides Property SelectedMultiSensorCalibration As MultisensorCalibrationAndCorrection
        Get
            Return _selectedMultiSensorCalibration
        End Get
        Set(value As MultisensorCalibrationAndCorrection)
            ' The whole change, including the exposure check and the push into the digitizer, runs
            ' on the dispatcher.
            DispatcherHelper.DispatchInvokeIfNecessary(Sub() ChangeSelectedMultiSensorCalibration(value))
        End Set
    End Property

    Public Overrides ReadOnly Property CanChangeMultiSensorCalibration As Boolean
        Get
            ' This is True only with a digitizer, at least one loaded calibration and no
            ' running exposure. After CloseConnection the list is empty, so it is False.
            If _digitizer Is Nothing Then
                Return False
            ElseIf (_multiSensorCalibrations IsNot Nothing AndAlso
                   _multiSensorCalibrations.Count > 0) Then
                Return CanChangeTriggerSettings
            Else
                Return False
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property ConnectedSensorInfo As IDictionary(Of Sensor, SensorInfo)
        Get
            Return _connectedSensorInfo
        End Get
    End Property

    Public WriteOnly Property ActiveSensorsInternal As IDictionary(Of Sensor, SensorInfo)
        Set(value As IDictionary(Of Sensor, SensorInfo))
            ' The cast requires a concrete Dictionary. The notification uses the literal name
            ' "ActiveSensors" rather than a PN constant.
            _connectedSensorInfo = CType(value, Dictionary(Of Sensor, SensorInfo))
            DispatcherHelper.DispatchInvokeIfNecessary(Sub() OnPropertyChanged("ActiveSensors"))
        End Set
    End Property

    ''' <summary>
    ''' Contains the values currently shown in the monitoring device. 
    ''' </summary>
    ''' <value>
    ''' The monitoring items.
    ''' </value>
    Public Overrides ReadOnly Property MonitoringItems As SingleMeasurement
        Get
            ' Passes through the digitizer's monitoring values, so a digitizer must exist.
            Return _digitizer.MonitoringSensors
        End Get
    End Property

    ''' <summary>
    ''' Gets the stabilization count down in seconds or 0 when stabilization is not active..
    ''' </summary>
    ''' <value>
    ''' the stabilization count down.
    ''' </value>
    Public Overrides ReadOnly Property StabilizationCountDownSeconds As Integer
        Get
            Return _stabilizationCountDownSeconds
        End Get
    End Property

    ''' <summary>
    ''' Gets the type of the digitizer.
    ''' </summary>
    ''' <value>
    ''' The type of the digitizer.
    ''' </value>
    Public Overrides ReadOnly Property DigitizerType As Type
        Get
            ' Returns Nothing only with the parameterless constructor; after close the disposed
            ' digitizer's type is still returned.
            If _digitizer IsNot Nothing Then
                Return _digitizer.GetType
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating whether the dynamic stop trigger is enabled. Relevant to the Digitizer.TriggerSettings
    ''' </summary>
    ''' <value>
    ''' <c>true</c> if the dynamic stop trigger is enabled; otherwise, <c>false</c>.
    ''' </value>
    Public Overrides Property IsDynamicStopTriggerEnabled As Boolean
        Get
            Return _isDynamicStopTriggerEnabled
        End Get
        Set(value As Boolean)
            ' For sources other than DoseDiode, IonChamber and ClampMeter, the next
            ' SetOrRecoverDynamicStopTriggerSettingAvailability overwrites this value with True.
            _isDynamicStopTriggerEnabled = value

            If _digitizer IsNot Nothing Then
                _digitizer.TriggerSettings.IsDynamicStopTriggerEnabled = value
                _digitizer.Restart()
            End If

            OnPropertyChanged(IsDynamicStopTriggerEnabledPN)
        End Set
    End Property
End Class
