' Defines a contract that pairs a MeasurementDevice with a SingleMeasurement and offers ways to
' write, read and remove measurement items keyed by ItemType and SensorType. Results arrive as
' unit-bearing numbers with optional precision, booleans, dates, strings, integers, framework
' ValueBase objects, sample waves with a start time, or time-interval data. Other members set the
' measurement's state and health, record faults and per-sensor out-of-range conditions, and manage
' a bandwidth filter frequency in hertz. The Imports let these signatures name framework types
' without qualification.
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units

Public Interface IMeasurementWrapper

	''' <summary>
	''' Both are read-write, so the device or measurement that the other members act on can be
	''' replaced after the wrapper is created.
	''' </summary>
	Property Device As MeasurementDevice
	Property Measurement As SingleMeasurement

	''' <summary>
	''' Overloads pick what to remove by item type alone, by a MeasurementItemIdentifierTriple, or
	''' by item type plus sensor type (declared further down).
	''' </summary>
	Sub RemoveIfPresent(ByVal itemType As ItemType)
	Sub RemoveIfPresent(ByVal itemTriple As MeasurementItemIdentifierTriple)
	Sub FlushMeasurementItems()
	''' <summary>
	''' Numeric results carry an AtomUnit; this overload also takes a precision, and the next one
	''' leaves it out.
	''' </summary>
	Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal precision As Integer, ByVal unit As AtomUnit, ByVal value As Double)
	Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal unit As AtomUnit, ByVal value As Double)
	''' <summary>
	''' Takes the same arguments as the precision overload, plus a MeasurementManipulator passed in
	''' first.
	''' </summary>
	Sub SetNumericResult(ByVal manipulator As MeasurementManipulator, ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal precision As Integer, ByVal unit As AtomUnit, ByVal value As Double)
	Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As ValueBase)
	Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As Boolean)
	Sub SetBooleanResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As Boolean)
	Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As DateTime)
	Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As String)
	Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As Integer)
	Sub SetMeasurementWave(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal unit As AtomUnit, ByVal wave() As Single, ByVal startTime As Double)
	''' <summary>
	''' Takes a sensor's dose integral, rate, rate wave with its start time and a pulsed value in
	''' one call; the mA variant below takes the same set minus the sensor type and the pulsed
	''' value.
	''' </summary>
	Sub SetDoseSensorResults(ByVal sensorType As SensorType, ByVal integral As Double, ByVal rate As Double, ByVal doseRateWave() As Single, ByVal pulsed As Double, ByVal waveStartTime As Double)
	Sub SetmASensorResults(ByVal integral As Double, ByVal rate As Double, ByVal wave As Single(), ByVal waveStartTime As Double)
	''' <summary>
	''' On the read side, these return dose per sensor type, the clamp integral, and any numeric
	''' item by item and sensor type, each as a Double.
	''' </summary>
	Function GetSensorDose(ByVal sensorType As SensorType) As Double
	Function GetClampIntegral() As Double
	Function GetSensorNumericValue(ByVal itemType As ItemType, ByVal sensorType As SensorType) As Double
	Sub AddMeasurementItem(ByVal item As MeasurementItem)
	Sub AddClonedMeasurementItem(ByVal item As MeasurementItem)
	Sub AddClampRatiosResult()
	Sub AddClampRatioResult(ByVal sensorType As SensorType, ByVal baseCurrentRate As Double)
	Sub RemoveIfPresent(ByVal itemType As ItemType, ByVal sensorType As SensorType)
	''' <summary>
	''' The full name selects the framework's MeasurementState rather than the Talbelia.Devices enum
	''' of the same name.
	''' </summary>
	Sub SetMeasurementState(ByVal measurementState As Obdedex.MeasurementFramework.Measurement.MeasurementState)
	Sub SetMeasurementHealth(ByVal measurementHealth As MeasurementHealth)
	''' <summary>
	''' Suppressing a sensor's wave is paired with a message identifier string, given per sensor
	''' type.
	''' </summary>
	Sub SetWaveSuppression(ByVal sensorType As SensorType, ByVal suppressWave As Boolean, ByVal waveMessageId As String)
	Sub AddMultisensorBaseCalibrationInfo(ByVal tuple As MultisensorCalibrationAndCorrection)
	Sub AddMultisensorBaseCorrectionInfo(ByVal tuple As MultisensorCalibrationAndCorrection)
	Sub SetMeasurementKVWave(ByVal wave() As Single, ByVal startTime As Double)
	''' <summary>
	''' The bandwidth filter is handled through a hertz setter, a remover, an enabled check and a
	''' hertz getter, with the frequency held as an Integer.
	''' </summary>
	Sub SetBandwidthFilterHertz(ByVal bandwidthHertz As Integer)
	Sub RemoveBandwidthFilter()
	Function IsBandwidthFilterEnabled() As Boolean
	Function IsExtractedMeasurement() As Boolean
	Function GetBandwidthFilterHertz() As Integer
	Sub CreateAndAddDoseRatios()
	''' <summary>
	''' A time interval takes significant digits and the AtomUnit of the wave it belongs to, not a
	''' unit of its own.
	''' </summary>
	Sub SetTimeInterval(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As TimeIntervalData, ByVal significantDigits As Integer, ByVal unitOfCorrespondingWave As AtomUnit)
	Sub SetIlluminanceResult(ByVal lux As Double)
	Sub SetLuminanceResult(ByVal candelaPerSquareMeter As Double)
	''' <summary>
	''' Out-of-range flags exist separately for light, dose diode, ion chamber, clamp and Agms, and
	''' none of them takes arguments; the fault setter instead takes free text.
	''' </summary>
	Sub SetLightIsOutOfRange()
	Sub SetFaultAndAddToErrorDescription(ByVal text As String)
	Sub SetDoseDiodeIsOutOfRange()
	Sub SetIonChamberIsOutOfRange()
	Sub SetClampIsOutOfRange()
	Sub SetAgmsIsOutOfRange()

End Interface
