Namespace Digitizer

    ''' <summary>
    ''' The configuration the native digitizer driver works with: protocol and measurement settings,
    ''' the calibration pages read from the device with the sensor identification made from them,
    ''' the kV stack calibration and the per-input thresholds. Whether a sensor is relevant follows
    ''' the thresholds of its input; whether it is present follows the sensor identification.
    ''' </summary>
    Public Class DigitizerRawConfiguration
        Implements IDigitizerRawConfiguration

        ''' <summary>Time between two samples of the digitizer buffer, in seconds.</summary>
        Public Const SampleInterval As Double = 0.0001024

        ''' <summary>Samples the driver reads per block.</summary>
        Private Const SamplesPerBlockCount As Integer = 1954

        ''' <summary>The sensors that can start a measurement.</summary>
        Private Shared ReadOnly TriggerSensors As Sensor() = {Sensor.DoseDiode, Sensor.IonChamber, Sensor.DAPChamber, Sensor.kVStack, Sensor.LuminanceMeter, Sensor.DAPCheckPlus}

        ''' <summary>The sensors that can be attached to the digitizer.</summary>
        Private Shared ReadOnly AttachableSensors As Sensor() = {Sensor.DoseDiode, Sensor.IonChamber, Sensor.DAPChamber, Sensor.kVStack, Sensor.LuminanceMeter, Sensor.DAPCheckPlus, Sensor.Clamp}

        Public Property DigitizerProtocol As DigitizerProtocol Implements IDigitizerRawConfiguration.DigitizerProtocol
        Public Property DigitizerSettings As DigitizerSettings Implements IDigitizerRawConfiguration.DigitizerSettings
        Public Property SensorIdentification As ISensorIdentification Implements IDigitizerRawConfiguration.SensorIdentification
        Public Property Calibration As Byte(,) Implements IDigitizerRawConfiguration.Calibration
        Public Property kVCalibration As IKVStackCalibration Implements IDigitizerRawConfiguration.kVCalibration
        Public Property ScaleFactors As Double() Implements IDigitizerRawConfiguration.ScaleFactors
        Public Property Thresholds As IThresholdsAndScaleFactors Implements IDigitizerRawConfiguration.Thresholds

        ''' <summary>
        ''' The digitizer input a sensor is read on.
        ''' </summary>
        Private Shared Function InputOf(sensor As Sensor) As DigitizerInput
            Select Case sensor
                Case Sensor.DoseDiode
                    Return DigitizerInput.Diode
                Case Sensor.IonChamber, Sensor.DAPChamber, Sensor.DLPChamber
                    Return DigitizerInput.Chamber
                Case Sensor.Clamp
                    Return DigitizerInput.mA
                Case Sensor.kVStack
                    Return DigitizerInput.kVD1
                Case Sensor.LuminanceMeter, Sensor.IlluminanceMeter, Sensor.DAPCheckPlus, Sensor.Aux
                    Return DigitizerInput.Aux
                Case Else
                    Return DigitizerInput.Spare
            End Select
        End Function

        ''' <summary>
        ''' The page of the sample buffer that holds the sensor's input.
        ''' </summary>
        Default Public ReadOnly Property SensorIndex(sensor As Sensor) As Integer Implements IDigitizerRawConfiguration.SensorIndex
            Get
                Return CInt(InputOf(sensor))
            End Get
        End Property

        ''' <summary>
        ''' The digitizer itself is always relevant; a sensor is when the thresholds mark its input
        ''' relevant.
        ''' </summary>
        Public ReadOnly Property IsSensorRelevant(sensor As Sensor) As Boolean Implements IDigitizerRawConfiguration.IsSensorRelevant
            Get
                If sensor = Sensor.Digitizer Then Return True
                Return Thresholds.IsRelevant(InputOf(sensor))
            End Get
        End Property

        ''' <summary>
        ''' Whether the sensor identification lists the sensor.
        ''' </summary>
        Public ReadOnly Property IsSensorPresent(sensor As Sensor) As Boolean Implements IDigitizerRawConfiguration.IsSensorPresent
            Get
                Dim identification = SensorIdentification
                If identification Is Nothing Then Return False
                Select Case sensor
                    Case Sensor.Digitizer
                        Return identification.DigitizerInfo IsNot Nothing
                    Case Sensor.DoseDiode
                        Return identification.DoseDiode IsNot Nothing
                    Case Sensor.IonChamber, Sensor.DLPChamber
                        Return identification.IonChamber IsNot Nothing
                    Case Sensor.DAPChamber
                        Return identification.DAPChamber IsNot Nothing
                    Case Sensor.kVStack
                        Return identification.KV IsNot Nothing
                    Case Sensor.LuminanceMeter, Sensor.IlluminanceMeter
                        Return identification.LightSensor IsNot Nothing
                    Case Sensor.DAPCheckPlus
                        Return identification.DAPCheckPlusSensor IsNot Nothing
                    Case Sensor.Clamp
                        Return identification.Clamp IsNot Nothing
                    Case Else
                        Return False
                End Select
            End Get
        End Property

        Public ReadOnly Property CountOfSensorsPresent As Integer Implements IDigitizerRawConfiguration.CountOfSensorsPresent
            Get
                Return AttachableSensors.Count(Function(s) IsSensorPresent(s))
            End Get
        End Property

        Public ReadOnly Property CountOfTriggerSensorsPresent As Integer Implements IDigitizerRawConfiguration.CountOfTriggerSensorsPresent
            Get
                Return TriggerSensors.Count(Function(s) IsSensorPresent(s))
            End Get
        End Property

        Public ReadOnly Property IsAValidTriggerSensorPresent As Boolean Implements IDigitizerRawConfiguration.IsAValidTriggerSensorPresent
            Get
                Return CountOfTriggerSensorsPresent > 0
            End Get
        End Property

        Public ReadOnly Property IsOnlyThisSensorPresent(sensor As Sensor) As Boolean Implements IDigitizerRawConfiguration.IsOnlyThisSensorPresent
            Get
                Return IsSensorPresent(sensor) AndAlso CountOfSensorsPresent = 1
            End Get
        End Property

        Public ReadOnly Property IsOnlyThisTriggerSensorPresent(sensor As Sensor) As Boolean Implements IDigitizerRawConfiguration.IsOnlyThisTriggerSensorPresent
            Get
                Return IsSensorPresent(sensor) AndAlso CountOfTriggerSensorsPresent = 1
            End Get
        End Property

        Public ReadOnly Property IsAnySensorPresent As Boolean Implements IDigitizerRawConfiguration.IsAnySensorPresent
            Get
                Return CountOfSensorsPresent > 0
            End Get
        End Property

        Public ReadOnly Property IsChamberRelevant As Boolean Implements IDigitizerRawConfiguration.IsChamberRelevant
            Get
                Return IsSensorRelevant(Sensor.IonChamber)
            End Get
        End Property

        Public ReadOnly Property IsDoseDiodeRelevant As Boolean Implements IDigitizerRawConfiguration.IsDoseDiodeRelevant
            Get
                Return IsSensorRelevant(Sensor.DoseDiode)
            End Get
        End Property

        ''' <summary>
        ''' The chamber records waves when it averages over peaks (as ChamberSettings.IsWaveModeEnabled).
        ''' </summary>
        Public ReadOnly Property IsWaveModeActive As Boolean Implements IDigitizerRawConfiguration.IsWaveModeActive
            Get
                Return DigitizerSettings.MeasChamberAveragesInPeak > 0
            End Get
        End Property

        Public ReadOnly Property IsWaveModeInactive As Boolean Implements IDigitizerRawConfiguration.IsWaveModeInactive
            Get
                Return Not IsWaveModeActive
            End Get
        End Property

        Public ReadOnly Property IsIonChamberAdapterConnected As Boolean Implements IDigitizerRawConfiguration.IsIonChamberAdapterConnected
            Get
                Return IsSensorPresent(Sensor.IonChamber)
            End Get
        End Property

        ''' <summary>
        ''' A legacy chamber carries no id of its own on the adapter's calibration page.
        ''' </summary>
        Public ReadOnly Property IsLegacyChamberConnected As Boolean Implements IDigitizerRawConfiguration.IsLegacyChamberConnected
            Get
                Return IsIonChamberAdapterConnected AndAlso String.IsNullOrWhiteSpace(SensorIdentification.IonChamber.Id)
            End Get
        End Property

        Public ReadOnly Property IsStandardChamberConnected As Boolean Implements IDigitizerRawConfiguration.IsStandardChamberConnected
            Get
                Return IsIonChamberAdapterConnected AndAlso Not IsLegacyChamberConnected
            End Get
        End Property

        ''' <summary>
        ''' A dose-length-product (CT) chamber names itself DLP in its id.
        ''' </summary>
        Public ReadOnly Property IsDlpChamberConnected As Boolean Implements IDigitizerRawConfiguration.IsDlpChamberConnected
            Get
                Return IsStandardChamberConnected AndAlso SensorIdentification.IonChamber.Id.IndexOf("DLP", StringComparison.OrdinalIgnoreCase) >= 0
            End Get
        End Property

        ''' <summary>
        ''' The kV calibration page marks an AGMS Plus with &amp;HFF in byte 4 and the 16-bit value 1
        ''' in bytes 5 and 6 (as RawExposureToExcelMacroFiles reads it).
        ''' </summary>
        Public ReadOnly Property IsAgmsPlusConnected As Boolean Implements IDigitizerRawConfiguration.IsAgmsPlusConnected
            Get
                If Calibration Is Nothing Then Return False
                Return Calibration(1, 4) = &HFF AndAlso Calibration(1, 5) + Calibration(1, 6) * 256 = 1
            End Get
        End Property

        Public ReadOnly Property SamplesPerBlock As Integer Implements IDigitizerRawConfiguration.SamplesPerBlock
            Get
                Return SamplesPerBlockCount
            End Get
        End Property

        Public ReadOnly Property BlockInterval As Double Implements IDigitizerRawConfiguration.BlockInterval
            Get
                Return SamplesPerBlockCount * SampleInterval
            End Get
        End Property

        Public ReadOnly Property MaxSampleCount As Integer Implements IDigitizerRawConfiguration.MaxSampleCount
            Get
                Return DigitizerSettings.MeasMaxBlocks * SamplesPerBlockCount
            End Get
        End Property

        ''' <summary>
        ''' Temperature readings came from the native USB driver, which this program no longer runs.
        ''' </summary>
        Public Sub SetTemperatureReadingMode() Implements IDigitizerRawConfiguration.SetTemperatureReadingMode
            Throw New NotSupportedException("Temperature readings need the native USB digitizer driver, which is not available.")
        End Sub

        ''' <summary>
        ''' Makes the sensor identification anew from the calibration pages.
        ''' </summary>
        Public Sub UpdateSensorIdentification() Implements IDigitizerRawConfiguration.UpdateSensorIdentification
            SensorIdentification = SensorIdentificationConverter.ConvertFromCalArray(Calibration)
        End Sub

    End Class

End Namespace
