' Exposes the digitizer's raw setup: protocol, settings, sensor identification, calibration data,
' scale factors and thresholds, plus derived yes/no and count queries about which sensors are
' attached. Most sensor queries take a Sensor key. The Default indexer turns one into its index,
' so callers can write config(sensor). Apart from the settable properties,
' SetTemperatureReadingMode and UpdateSensorIdentification are the only members that act rather
' than read.
Imports Obdedex.MeasurementFramework.Types

Public Interface IDigitizerRawConfiguration

    Property DigitizerProtocol As DigitizerProtocol
    Property DigitizerSettings As DigitizerSettings
    Property SensorIdentification As ISensorIdentification
    ''' <summary>
    ''' A two-dimensional byte table, unlike kVCalibration, which carries typed values through
    ''' IKVStackCalibration.
    ''' </summary>
    Property Calibration As Byte(,)
    Property kVCalibration As IKVStackCalibration
    Property ScaleFactors As Double()
    Property Thresholds As IThresholdsAndScaleFactors
    Default ReadOnly Property SensorIndex(sensor As Sensor) As Integer
    ReadOnly Property IsSensorRelevant(sensor As Sensor) As Boolean
    ReadOnly Property IsAValidTriggerSensorPresent As Boolean
    ReadOnly Property CountOfSensorsPresent As Integer
    ReadOnly Property CountOfTriggerSensorsPresent As Integer
    ReadOnly Property IsOnlyThisSensorPresent(sensor As Sensor) As Boolean
    ReadOnly Property IsOnlyThisTriggerSensorPresent(sensor As Sensor) As Boolean
    ReadOnly Property IsAnySensorPresent As Boolean
    ReadOnly Property IsChamberRelevant As Boolean
    ReadOnly Property IsDoseDiodeRelevant As Boolean
    ''' <summary>
    ''' Wave mode is exposed here both as active and as inactive, separately from
    ''' IChamberSettings.IsWaveModeEnabled.
    ''' </summary>
    ReadOnly Property IsWaveModeActive As Boolean
    ReadOnly Property IsWaveModeInactive As Boolean
    ReadOnly Property IsIonChamberAdapterConnected As Boolean
    ReadOnly Property IsLegacyChamberConnected As Boolean
    ReadOnly Property IsStandardChamberConnected As Boolean
    ReadOnly Property IsDlpChamberConnected As Boolean
    ReadOnly Property IsSensorPresent(sensor As Sensor) As Boolean
    ReadOnly Property IsAgmsPlusConnected As Boolean
    ReadOnly Property SamplesPerBlock As Integer
    ReadOnly Property BlockInterval As Double
    ReadOnly Property MaxSampleCount As Integer
    Sub SetTemperatureReadingMode()
    Sub UpdateSensorIdentification()

End Interface
