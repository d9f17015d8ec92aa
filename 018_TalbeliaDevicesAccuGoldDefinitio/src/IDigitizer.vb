' Defines the device contract the rest of the program drives. A factory hands out IDigitizer
' instances, each disposable, which are connected, configured through chamber, trigger and
' pre-pulse settings, then started or restarted. Live results come out through CurrentMeasurement
' and MonitoringSensors. Progress shows in DigitizerState, MeasurementState and ConnectionState,
' backed by PropertyChanged and the stabilization countdown event. Calibration and correction
' objects from the other interfaces here are pushed in through the Apply methods, and on-sensor
' calibrations are read back as version-1 headers.
Imports System.ComponentModel
Imports Obdedex.MeasurementFramework.Measurement
Imports System.Threading

Public Interface IDigitizerFactory
    Function CreateDigitizer() As IDigitizer
End Interface


Public Interface IDigitizer

    Inherits IDisposable

    Event PropertyChanged As PropertyChangedEventHandler
    ''' <summary>
    ''' Occurs, when an exception occurred in the measurement thread
    ''' </summary>
    ''' <remarks></remarks>
    Event ExceptionOccurredInMeasurementThread As EventHandler(Of ThreadExceptionEventArgs)
    Event StabilizationCountdownSecondsChanged As EventHandler(Of IntegerEventChangedArgs)

    ReadOnly Property RawConfiguration As IDigitizerRawConfiguration
    ReadOnly Property CurrentMeasurement As SingleMeasurement
    ReadOnly Property MonitoringSensors As SingleMeasurement
    ReadOnly Property DigitizerState As DigitizerState

    ReadOnly Property MeasurementState As AccuGoldMeasurementState

    ReadOnly Property IsConnected As Boolean
    ReadOnly Property ConnectionState As ConnectionState

    Property ChamberSettings As IChamberSettings
    Property TriggerSettings As ITriggerSettings
    Property IsPrePulseModeEnabled As Boolean

    Sub Connect()
    Sub ConnectByDeviceIndex(deviceIndex As Integer)
    Sub Disconnect()

    Sub StartMeasurement()
    Sub Restart()

    Sub ApplykVStackCalibration(kvStackCalibration As IKVStackCalibration)
    Sub ApplyMultisensorCorrection(multisensorCorrection As IMultisensorCorrectionBase)
    Sub CancelStabilization()
    Sub SetEndOfExposureDelaySeconds(delaySeconds As Double)
    Sub SetEndOfExposureDelayForLightMeasurement()
    Function ReadOnSensorCalibrations() As IEnumerable(Of IMultisensorCalibrationHeaderVersion1)
    Sub UpdateAgmsSerial()
    Function GetSensorList() As System.Collections.Generic.IDictionary(Of Sensor, SensorInfo)

End Interface
