' Declares what a digitizer exposes to callers: connecting by default or by device index, starting
' and restarting measurements, cancelling stabilization, applying kV stack calibrations and
' multisensor corrections, and setting trigger, chamber, pre-pulse and end-of-exposure delay
' options. Callers read results and status through read-only properties and two events.
' Implementers must also support Dispose because the interface inherits IDisposable.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Device

Public Interface IDigitizer
    Inherits IDisposable
    ''' <summary>
    ''' Listeners receive the exception inside ThreadExceptionEventArgs.
    ''' </summary>
    Event ExceptionOccouredInMeasurementThread As EventHandler(Of Threading.ThreadExceptionEventArgs)
    Event StabilizationCountDownSecondsChanged As EventHandler(Of IntegerEventChangedArgs)

    ReadOnly Property RawConfiguration() As IDigitizerRawConfiguration
    ReadOnly Property CurrentMeasurement() As SingleMeasurement
    ReadOnly Property MonitoringSensors() As SingleMeasurement
    ReadOnly Property DigitizerState() As DigitizerState
    ReadOnly Property MeasurementState() As MeasurementState
    ReadOnly Property IsConnected() As Boolean
    Property ChamberSettings() As ChamberSettings
    Property TriggerSettings() As TriggerSettings
    Property IsPrePulseModeEnabled() As Boolean

    Sub Connect()
    Sub ConnectByDeviceIndex(ByVal deviceIndex As Integer)
    Sub Disconnect()
    Sub StartMeasurement()
    Sub ReStart()
    Sub ApplykVStackCalibration(ByVal kvStackCalibration As IKVStackCalibration)
    Sub ApplyMultisensorCorrection(ByVal multiSensorCorrection As MultiSensorCorrection)
    Sub CancelStabilization()
    Sub SetEndOfExposureDelaySeconds(ByVal delaySeconds As Int32)
    Sub SetEndOfExposureDelayForLightMeasurement()

    Function ReadOnSensorCalibrations() As IEnumerable(Of MultiSensorCalibrationHeader)
    Sub UpdateAgmsSerial()
End Interface
