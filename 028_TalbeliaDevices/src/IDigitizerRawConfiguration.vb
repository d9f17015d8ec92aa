''' <summary>
''' Declares the raw configuration of a digitizer: its protocol and settings, its sensor
''' identification, a two-dimensional byte calibration table, the kV stack calibration, scale
''' factors and thresholds. Read-only queries built on these report per Sensor whether it is
''' relevant, present or the only one present, how many sensors and trigger sensors are present, and
''' whether a valid trigger sensor exists. Further queries cover chamber and adapter types, wave
''' mode (exposed as both active and inactive), and acquisition sizing through samples per block,
''' block interval and maximum sample count. Two subs change state: one for temperature reading mode
''' and one to refresh sensor identification.
''' </summary>
Public Interface IDigitizerRawConfiguration
    Property DigitizerProtocol As DigitizerProtocol
    Property DigitizerSettings As DigitizerSettings
    Property SensorIdentification As SensorIdentification
    Property Calibration As Byte(,)
    Property kVCalibration As KVStackCalibration
    Property ScaleFactors As Double()
    Property Thresholds As ThresholdsAndScaleFactors

    ReadOnly Property SensorIndex(sensor As Sensor) As Integer
    ReadOnly Property IsSensorRelevant(sensor As Sensor) As Boolean
    ReadOnly Property IsAValidTriggerSensorPresent As Boolean

    ReadOnly Property CountOfSensorsPresent As Integer
    ReadOnly Property CountOfTriggerSensorsPresent As Integer
    ''' <remarks>sensor needs to be relevant; the checking for relevance is on you</remarks>
    ReadOnly Property IsOnlyThisSensorPresent(sensor As Sensor) As Boolean

    ReadOnly Property IsOnlyThisTriggerSensorPresent(sensor As Sensor) As Boolean
    ' Is there any sensor?
    ReadOnly Property IsAnySensorPresent As Boolean


    ReadOnly Property IsChamberRelevant As Boolean
    ReadOnly Property IsDoseDiodeRelevant As Boolean
    ReadOnly Property IsWaveModeActive As Boolean
    ReadOnly Property IsWaveModeInactive As Boolean
    ReadOnly Property IsIonChamberAdapterConnected As Boolean
    ReadOnly Property IsLegacyChamberConnected As Boolean
    ReadOnly Property IsStandardChamberConnected As Boolean

    ''' <remarks>sensor needs to be relevant; the checking for relevance is on you</remarks>
    ReadOnly Property IsSensorPresent(sensor As Sensor) As Boolean
    ReadOnly Property IsAgmsPlusConnected As Boolean
    ReadOnly Property SamplesPerBlock As Integer
    ReadOnly Property BlockInterval As Double
    ReadOnly Property MaxSampleCount As Integer
    Sub SetTemperatureReadingMode()
    Sub UpdateSensorIdentification()
End Interface
