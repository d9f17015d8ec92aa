Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Digitizer
    ''' <summary>
    ''' Reads and writes result items on one SingleMeasurement. Sensor-typed members key items by
    ''' item type and sensor type.
    ''' </summary>
    Public Interface IMeasurementWrapper

        ''' <summary>
        ''' Every call acts on this measurement; replacing it sends later writes to the new one.
        ''' </summary>
        Property Measurement As SingleMeasurement

        'Remove a Measurementitem by type
        Sub RemoveIfPresent(itemType As ItemType)
        'Remove a Measurementitem by triple
        Sub RemoveIfPresent(itemTriple As MeasurementItemIdentifierTriple)

        ''' <summary>
        ''' Clears the measurement items.
        ''' </summary>
        Sub FlushMeasurementItems()
        ''' <summary>
        ''' Item types listed here are kept by the flush.
        ''' </summary>
        Sub FlushMeasurementItems(whiteListedItemTypes As IEnumerable(Of ItemType))

        'Set the Value with valuedatatype of the result 
        Sub SetMeasurementResult(itemType As ItemType, sensorType As SensorType, value As ValueBase)
        'Set the numeric value with significantnumbers and unit of the result
        Sub SetMeasurementResult(itemType As ItemType, sensorType As SensorType, precision As Integer, unit As AtomUnit, value As Double)
        'Set the numeric value with significantnumbers and unit of the result
        Sub SetMeasurementResult(itemType As ItemType, sensorType As SensorType, unit As AtomUnit, value As Double)
        'Set the numeric value with significantnumbers and unit of the result
        Sub SetNumericResult(manipulator As Obdedex.MeasurementFramework.Measurement.MeasurementManipulator, itemType As ItemType, sensorType As SensorType, precision As Integer, unit As AtomUnit, value As Double)

        'Set boolean value
        Sub SetMeasurementResult(itemType As ItemType, sensorType As SensorType, value As Boolean)
        'Set boolean value
        Sub SetBooleanResult(itemType As ItemType, sensorType As SensorType, value As Boolean)
        ' Date/Time Stamp results
        Sub SetMeasurementResult(itemType As ItemType, sensorType As SensorType, value As DateTime)
        ' String Message results
        Sub SetMeasurementResult(itemType As ItemType, sensorType As SensorType, value As String)
        ' Integer Counter results
        Sub SetMeasurementResult(itemType As ItemType, sensorType As SensorType, value As Integer)
        ' Sensortype results
        Sub SetMeasurementResult(itemType As ItemType, sensorType As SensorType, value As SensorType)
        'Set the waveform including unit and starttime
        Sub SetMeasurementWave(itemType As ItemType, sensorType As SensorType, unit As AtomUnit, wave As Single(), startTime As Double)

        'Sets the doses for a dose sensor with integral, rate which have a linear relationship to a doserate array and one pulsed dose
        Sub SetDoseSensorResults(sensorType As SensorType, integral As Double, rate As Double, doseRateWave As Single(), pulsed As Double, waveStartTime As Double)
        ''' <summary>
        ''' Rate at the end of the exposure for the sensor. The overload with itemType chooses the
        ''' item that receives it.
        ''' </summary>
        Sub SetDoseRateEndResult(sensorType As SensorType, rate As Double)
        Sub SetDoseRateEndResult(sensorType As SensorType, itemType As ItemType, rate As Double)
        ''' <summary>
        ''' Held rate for the sensor. The overload with itemType chooses the item that receives it.
        ''' </summary>
        Sub SetDoseRateHoldResult(sensorType As SensorType, rate As Double)
        Sub SetDoseRateHoldResult(sensorType As SensorType, itemType As ItemType, rate As Double)

        'Sets the dose results for a DAP-Sensor DAPbased Waveform
        Sub SetDAPSensorResults(sensorType As SensorType, dap As Double, rate As Double, dapPerPulse As Double, dapRateWave As Single(), waveStartTime As Double)

        ' Ma Sensor
        Sub SetmASensorResults(integral As Double, rate As Double, wave As Single(), waveStartTime As Double)

        'Returns the sensors dose derived by integrating the associated doserate wave.
        Function GetSensorDose(sensorType As SensorType) As Double

        'Returns the value of the Clamps Integral Dose.  Not all devices implement this interface, so the default is 0.
        Function GetClampIntegral() As Double

        'Returns the value of the specified Ion Chamber sensor
        Function GetSensorNumericValue(itemType As ItemType, sensorType As SensorType) As Double

        'Add the clone of a measurementitem to the underlaying singlemeasurement
        Sub AddMeasurementItem(item As MeasurementItem)

        Sub AddClonedMeasurementItem(item As MeasurementItem)

        'Removes the measurementitem if present from the underlaying singlemeasurement
        Sub RemoveIfPresent(itemType As ItemType, sensorType As SensorType)

        'Sets the overall healthstate of the measurement
        Sub SetMeasurementState(measurementState As MeasurementState)

        ' Sets the overall health of the measurement.
        Sub SetMeasurementHealth(measurementHealth As MeasurementHealth)

        'Sets flag indicating the suppression of the wave for the given sensor
        Sub SetWaveSuppression(sensorType As SensorType, suppressWave As Boolean, waveMessageId As String)

        ' Adds the given Multisensor Calibration Info including its CalibrationIdentifierTriple
        Sub AddMultisensorBaseCalibrationInfo(tuple As MultisensorCalibrationAndCorrection)
        ' Adds the given Multisensor Correction Info including its CorrectionIdentifierTriple
        Sub AddMultisensorBaseCorrectionInfo(tuple As MultisensorCalibrationAndCorrection)

        ' Setter for KV-Wave
        Sub SetMeasurementKVWave(wave() As Single, startTime As Double)

        ' Set the bandwidth filter
        Sub SetBandwidthFilterHertz(bandwidthHertz As Integer)

        ' Removes the bandwidth filter
        Sub RemoveBandwidthFilter()

        '' Does the measurement have the bandwidth flter
        Function IsBandwidthFilterEnabled() As Boolean

        ''' <summary>
        ''' WaveVisualizationImprover uses this to choose between the extraction start and end items
        ''' and time zero or the stop trigger time for interval bounds.
        ''' </summary>
        Function IsExtractedMeasurement() As Boolean

        Function IsComboModeMeasurement() As Boolean

        'get the bandwidth filter
        Function GetBandwidthFilterHertz() As Integer

        ''' <summary>
        ''' significantDigits and the unit describe the wave whose time axis the interval marks.
        ''' WaveVisualizationImprover passes 4 and seconds, with infinite bounds for open-ended
        ''' intervals.
        ''' </summary>
        Sub SetTimeInterval(itemType As ItemType, sensorType As SensorType, value As TimeIntervalData, significantDigits As Integer, unitOfCorrespondingWave As AtomUnit)

        ''' <summary>
        ''' Value in lux.
        ''' </summary>
        Sub SetIlluminanceResult(lux As Double)
        ''' <summary>
        ''' Value in candela per square metre.
        ''' </summary>
        Sub SetLuminanceResult(candelaPerSquareMeter As Double)

        ''' <summary>
        ''' Flags a fault and adds text to the error description.
        ''' </summary>
        Sub SetFaultAndAddToErrorDescription(text As String)

        ''' <summary>
        ''' Flags the given sensor as out of range.
        ''' </summary>
        Sub SetSensorOutOfRange(sensorType As SensorType)

        ' Generates and adds the sensor ratio results
        Sub CalculateAndAddSensorRatioResults()

    End Interface
End Namespace
