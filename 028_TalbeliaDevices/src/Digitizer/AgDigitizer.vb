Imports System.ComponentModel
Imports System.Threading
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.Exceptions
Imports Talbelia.Devices.Digitizer.MultiSensorCalibration

Namespace Digitizer
    ''' <summary>
    ''' The AccuGold digitizer on USB, driven through the native agHost.dll (NativeMethods). A
    ''' connection opens a driver handle (init_com), which Disconnect and Dispose close again
    ''' (close_com). Every call that talks to the device goes through the native library, so
    ''' without it these calls throw DllNotFoundException.
    ''' </summary>
    Public Class AgDigitizer
        Implements IDigitizer

        ''' <summary>Digitizer inputs (DigitizerInput kVD1 to mA), one buffer page each.</summary>
        Private Const InputCount As Integer = 9
        ''' <summary>RealtimeValuesRaw reads 15 outputs.</summary>
        Private Const RealtimeOutputCount As Integer = 15
        ''' <summary>One zero accumulator per zero-refine row.</summary>
        Private Const ZeroAccumulatorCount As Integer = 12

        Private ReadOnly _rawConfiguration As DigitizerRawConfiguration
        Private ReadOnly _realtimeConverter As RealtimeValuesToMeasurementConverter
        Private ReadOnly _sensorStates As New DigitizerSensorStates()
        Private ReadOnly _zeroAcc As Double() = New Double(ZeroAccumulatorCount - 1) {}
        Private ReadOnly _realTimeOutputs As Double() = New Double(RealtimeOutputCount - 1) {}
        Private _buffer As Single(,)
        Private _blockAverages As Double(,)
        ''' <summary>Written by init_com; passed to every later native call.</summary>
        Private _ftdiHandle As Integer
        Private _connectionState As ConnectionState = ConnectionState.NotConnected
        Private _isReading As Boolean
        Private _endOfExposureDelaySeconds As Double
        Private _isEndOfExposureDelayForLightMeasurement As Boolean
        Private _isDisposed As Boolean

        Public Event PropertyChanged As PropertyChangedEventHandler Implements IDigitizer.PropertyChanged
        Public Event ExceptionOccurredInMeasurementThread As EventHandler(Of ThreadExceptionEventArgs) Implements IDigitizer.ExceptionOccurredInMeasurementThread
        Public Event StabilizationCountdownSecondsChanged As EventHandler(Of IntegerEventChangedArgs) Implements IDigitizer.StabilizationCountdownSecondsChanged

        ''' <summary>
        ''' Nothing is opened here; the trigger and chamber settings start as the configuration
        ''' gives them.
        ''' </summary>
        Public Sub New(rawConfiguration As DigitizerRawConfiguration)
            _rawConfiguration = rawConfiguration
            _realtimeConverter = New RealtimeValuesToMeasurementConverter(rawConfiguration)
            TriggerSettings = RawConfigurationToTriggerSettings.Convert(rawConfiguration)
            ChamberSettings = RawConfigurationToChamberSettings.Convert(rawConfiguration)
        End Sub

        Public ReadOnly Property RawConfiguration As IDigitizerRawConfiguration Implements IDigitizer.RawConfiguration
            Get
                Return _rawConfiguration
            End Get
        End Property

        Public ReadOnly Property CurrentMeasurement As SingleMeasurement Implements IDigitizer.CurrentMeasurement
        Public ReadOnly Property MonitoringSensors As SingleMeasurement Implements IDigitizer.MonitoringSensors
        Public ReadOnly Property DigitizerState As DigitizerState = DigitizerState.Undefined Implements IDigitizer.DigitizerState
        Public ReadOnly Property MeasurementState As AccuGoldMeasurementState = AccuGoldMeasurementState.None Implements IDigitizer.MeasurementState

        Public ReadOnly Property IsConnected As Boolean Implements IDigitizer.IsConnected
            Get
                Return _connectionState = ConnectionState.Connected
            End Get
        End Property

        Public ReadOnly Property ConnectionState As ConnectionState Implements IDigitizer.ConnectionState
            Get
                Return _connectionState
            End Get
        End Property

        Private WriteOnly Property ConnectionStateInternal As ConnectionState
            Set(value As ConnectionState)
                _connectionState = value
                OnPropertyChanged(NameOf(ConnectionState))
                OnPropertyChanged(NameOf(IsConnected))
            End Set
        End Property

        Public Property ChamberSettings As IChamberSettings Implements IDigitizer.ChamberSettings
        Public Property TriggerSettings As ITriggerSettings Implements IDigitizer.TriggerSettings
        Public Property IsPrePulseModeEnabled As Boolean Implements IDigitizer.IsPrePulseModeEnabled

        Public Sub Connect() Implements IDigitizer.Connect
            ConnectByDeviceIndex(0)
        End Sub

        ''' <summary>
        ''' Opens the driver and reads the calibration pages, from which the sensor identification
        ''' is made. The driver opens the device itself; init_com takes no index.
        ''' </summary>
        Public Sub ConnectByDeviceIndex(deviceIndex As Integer) Implements IDigitizer.ConnectByDeviceIndex
            AllocateBuffers()
            Dim result As Integer = NativeMethods.init_com(_rawConfiguration.DigitizerProtocol, _ftdiHandle,
                                                           _rawConfiguration.Thresholds.BaseArray, _zeroAcc, _realTimeOutputs,
                                                           _rawConfiguration.DigitizerSettings, _rawConfiguration.Calibration,
                                                           _sensorStates, _rawConfiguration.kVCalibration.BaseArray)
            If result <> 0 Then
                Throw New ConnectionDriverErrorException("init_com returned " & result)
            End If
            _rawConfiguration.UpdateSensorIdentification()
            ConnectionStateInternal = ConnectionState.Connected
        End Sub

        Private Sub AllocateBuffers()
            _buffer = New Single(InputCount - 1, _rawConfiguration.MaxSampleCount - 1) {}
            _blockAverages = New Double(_rawConfiguration.DigitizerSettings.MeasMaxBlocks - 1, InputCount - 1) {}
        End Sub

        ''' <summary>
        ''' Stops a running read and closes the driver handle. Does nothing when not connected.
        ''' </summary>
        Public Sub Disconnect() Implements IDigitizer.Disconnect
            If Not IsConnected Then Return
            ConnectionStateInternal = ConnectionState.Disconnecting
            If _isReading Then
                NativeMethods.StopRead(_ftdiHandle, _rawConfiguration.DigitizerProtocol.DataTimeOutMS)
                _isReading = False
            End If
            NativeMethods.close_com(_ftdiHandle)
            ConnectionStateInternal = ConnectionState.NotConnected
        End Sub

        ''' <summary>
        ''' Starts the acquisition with the current trigger and chamber settings.
        ''' </summary>
        Public Sub StartMeasurement() Implements IDigitizer.StartMeasurement
            ApplyTriggerAndChamberSettings()
            If NativeMethods.StartRead(_ftdiHandle, _buffer, _blockAverages) <> 0 Then
                Throw New MeasurementLoopCanNotStartException()
            End If
            _isReading = True
        End Sub

        ''' <summary>
        ''' Hands the current settings and kV calibration to the driver. Before a connection the
        ''' settings are only kept; they are applied when the measurement starts.
        ''' </summary>
        Public Sub Restart() Implements IDigitizer.Restart
            If Not IsConnected Then Return
            ApplyTriggerAndChamberSettings()
            NativeMethods.Restart(_rawConfiguration.DigitizerProtocol, _rawConfiguration.DigitizerSettings,
                                  _rawConfiguration.Calibration, _sensorStates,
                                  _rawConfiguration.kVCalibration.BaseArray, _buffer, _blockAverages)
        End Sub

        ''' <summary>
        ''' Only the trigger channel keeps thresholds. With the dynamic stop trigger off the stop
        ''' threshold equals the start threshold. The chamber settings apply only with a chamber.
        ''' </summary>
        Private Sub ApplyTriggerAndChamberSettings()
            Dim thresholds As IThresholdsAndScaleFactors = _rawConfiguration.Thresholds
            Dim settings As DigitizerSettings = _rawConfiguration.DigitizerSettings
            Dim channel As DigitizerInput = TriggerSettings.TriggerChannel

            thresholds.ClearTriggers()
            thresholds.StartThreshold(channel) = TriggerSettings.StartThreshold
            settings.ZeroInitialBufferSize = TriggerSettings.InitialZeroInitBlockCount
            settings.ZeroMaxRefineBlocks = TriggerSettings.MaxZeroRefineBlockCount
            settings.MeasStartThresholdTimeConstant = TriggerSettings.StartTimeFilterSamples
            settings.MeasStopThresholdTimeConstant = TriggerSettings.StopTimeFilterSamples
            settings.MeasBlocksInRealTimeUpdate = TriggerSettings.RealtimeUpdateBlockCount

            If _rawConfiguration.IsSensorPresent(Sensor.IonChamber) Then
                settings.MeasChamberAveragesInPeak = ChamberSettings.AveragesInPeaks
                settings.MeasChamberTimeConstant = ChamberSettings.RiseTimeMicroseconds
            End If

            If TriggerSettings.IsDynamicStopTriggerEnabled Then
                thresholds.RelativeStopThreshold(channel) = TriggerSettings.RelativeStopThreshold
                thresholds.StopThreshold(channel) = TriggerSettings.StopThreshold
            Else
                thresholds.RelativeStopThreshold(channel) = 1.0
                thresholds.StopThreshold(channel) = TriggerSettings.StartThreshold
            End If
        End Sub

        ''' <summary>
        ''' The new calibration goes to the driver with the next restart.
        ''' </summary>
        Public Sub ApplykVStackCalibration(kvStackCalibration As IKVStackCalibration) Implements IDigitizer.ApplykVStackCalibration
            _rawConfiguration.kVCalibration = kvStackCalibration
            Restart()
        End Sub

        Public Sub ApplyMultisensorCorrection(multisensorCorrection As IMultisensorCorrectionBase) Implements IDigitizer.ApplyMultisensorCorrection
            _realtimeConverter.MultiSensorCorrection = multisensorCorrection
        End Sub

        ''' <summary>
        ''' No stabilization countdown runs in this class, so there is none to cancel.
        ''' </summary>
        Public Sub CancelStabilization() Implements IDigitizer.CancelStabilization
        End Sub

        Public Sub SetEndOfExposureDelaySeconds(delaySeconds As Double) Implements IDigitizer.SetEndOfExposureDelaySeconds
            _endOfExposureDelaySeconds = delaySeconds
            _isEndOfExposureDelayForLightMeasurement = False
        End Sub

        Public Sub SetEndOfExposureDelayForLightMeasurement() Implements IDigitizer.SetEndOfExposureDelayForLightMeasurement
            _isEndOfExposureDelayForLightMeasurement = True
        End Sub

        ''' <summary>
        ''' Reads the calibrations stored on an AGMS Plus through the open driver handle.
        ''' </summary>
        Public Function ReadOnSensorCalibrations() As IEnumerable(Of IMultisensorCalibrationHeaderVersion1) Implements IDigitizer.ReadOnSensorCalibrations
            Return OnSensorCalibrationsReader.Read(_ftdiHandle, _rawConfiguration, CType(_rawConfiguration.kVCalibration, KVStackCalibration))
        End Function

        Public Sub UpdateAgmsSerial() Implements IDigitizer.UpdateAgmsSerial
            _rawConfiguration.UpdateSensorIdentification()
        End Sub

        Public Function GetSensorList() As IDictionary(Of Sensor, SensorInfo) Implements IDigitizer.GetSensorList
            Return SensorInfoListBuilder.ConvertToSensorInfoList(CType(_rawConfiguration.SensorIdentification, SensorIdentification))
        End Function

        ''' <summary>
        ''' Connects, takes the digitizer's type and serial from the calibration pages and
        ''' disconnects again.
        ''' </summary>
        Public Function ReadAgdmSerial(deviceIndex As Integer) As String
            ConnectByDeviceIndex(deviceIndex)
            Try
                Return _rawConfiguration.SensorIdentification.DigitizerInfo.TypeAndSerial
            Finally
                Disconnect()
            End Try
        End Function

        Private Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        ''' <summary>
        ''' Releases the driver handle if a connection is open.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If _isDisposed Then Return
            Disconnect()
            _isDisposed = True
        End Sub
    End Class
End Namespace
