' Builds simulated measurement results without hardware: each public function creates a
' SingleMeasurement, wraps it in a MeasurementManipulator, and private helpers add typed items
' keyed by item type, sensor and the device's type. The shared _random flag is set at the start of
' each dummy-measurement call and tells every helper whether to draw values from Rnd or use fixed
' numbers. CreateFaultedDummyMeasurement builds on CreateDummyMeasurement and then overwrites the
' health. CreateBasicResults stands apart and fills only state, health, start time and duration.
' The two waves are loaded from embedded text resources through DummyMeasurementFactoryWaves.
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Public Class DummyMeasurementFactory
    ''' <summary>
    ''' Shared by all calls and read by SetHealth, AddDosimetric, AddkV and Uncertainty; only the
    ''' two dummy-measurement functions write it, so the last call's setting governs what the
    ''' helpers produce.
    ''' </summary>
    Private Shared _random As Boolean

    ''' <summary>
    ''' With a private constructor the class cannot be instantiated and is used only through its
    ''' shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Fills a finished measurement with a start time, an exposure duration, doses and dose rates
    ''' for three sensors, kV values, filtration, HVL, two waves, a calibration title and a pulse
    ''' count of 13, and sets the health last. Throws ArgumentException when device is Nothing.
    ''' </summary>
    Public Shared Function CreateDummyMeasurement(ByVal device As MeasurementDevice, ByVal random As Boolean) As SingleMeasurement
        _random = random
        If device Is Nothing Then Throw New ArgumentException("device")

        Dim result = New SingleMeasurement()
        Dim manipulator = New MeasurementManipulator(result)

        ' Seeds Rnd from the seconds elapsed since midnight, so random-mode calls made at
        ' different times get different values.
        Randomize(Microsoft.VisualBasic.Timer)
        SetState(manipulator)
        DataSetDateTime(manipulator, device)
        AddDosimetric(manipulator, device)
        AddkV(manipulator, device)
        AddWave(manipulator, device)
        AddSensorInfos(manipulator, device)
        SetPulseCount(13, manipulator, device)
        ' In random mode about half of the results end up as Fault with an error-message item.
        SetHealth(manipulator, device)
        Return result
    End Function

    Public Shared Function CreateFaultedDummyMeasurement(ByVal device As MeasurementDevice, ByVal random As Boolean) As SingleMeasurement
        _random = random
        If device Is Nothing Then Throw New ArgumentException("device")

        ' The inner call resets _random to False, so the base measurement always gets the fixed
        ' values and Good health, whatever random was passed.
        Dim result = CreateDummyMeasurement(device, False)
        ' Replaces the Good health with Fault and adds the error-message item, so the faulted
        ' result is deterministic.
        SetHealth(New MeasurementManipulator(result), device, False)
        Return result
    End Function

    Private Shared Sub SetState(manipulator As MeasurementManipulator)
        manipulator.SetState(MeasurementState.Finished)
    End Sub

    ''' <remarks>Due to lack of physical device and measurement, kV may be too low. Try first if kV
    ''' is big enough, in order to not damage Multi Sensor on initial run, if no Multi Sensor is in place.</remarks>
    Private Shared Sub SetHealth(ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice)
        ' Rnd returns a value in [0, 1), so in random mode success has roughly even odds; with
        ' random off the measurement is always successful.
        Dim isSuccessful = If(_random, Rnd() > 0.5, True)

        manipulator.SetHealth(If(isSuccessful, MeasurementHealth.Good, MeasurementHealth.Fault))

        If Not isSuccessful Then
            Dim errormessage = "Dose too low for kV measurement"
            AddStringItem(manipulator, ItemTypes.ErrorMessage, Sensors.Digitizer, device, errormessage)
        End If
    End Sub

    ''' <remarks>Create a defined measurement for tests that needn't to be measured interactively. Use
    ''' SetHealth(New MeasurementManipulator(result), device) instead for interactive measurment</remarks>
    Private Shared Sub SetHealth(ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice,
                      ByVal healthy As Boolean)
        ' Deterministic variant used by CreateFaultedDummyMeasurement: the health follows the
        ' flag, and a Fault gets the same error-message item as the random variant.
        manipulator.SetHealth(If(healthy, MeasurementHealth.Good, MeasurementHealth.Fault))

        If Not healthy Then
            Dim errormessage = "Dose too low for kV measurement"
            AddStringItem(manipulator, ItemTypes.ErrorMessage, Sensors.Digitizer, device, errormessage)
        End If
    End Sub

    Private Shared Sub AddStringItem(ByVal manipulator As MeasurementManipulator, ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal device As MeasurementDevice, ByVal value As String)
        ' Builds the item from the device and this identifier, asks the manipulator for an item
        ' holding a ValueOfString, and writes the text into the returned value.
        Dim identifier = New MeasurementItemIdentifierTriple(itemType, sensorType, device.DeviceType)
        Dim item = New MeasurementItem(device, identifier)
        manipulator.GetOrCreateItemWithValueType(item, GetType(ValueOfString)).Result.SetData(value)
    End Sub

    Private Shared Sub DataSetDateTime(
                    ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice)
        Dim identifier = New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, device.DeviceType)
        Dim item = New MeasurementItem(device, identifier)

        ' Stamps the current local time as the start time on the Digitizer sensor, just as
        ' SetStartDateTime does when given DateTime.Now.
        manipulator.GetOrCreateItemWithValueType(item, GetType(ValueOfDateTime)).Result.SetData(System.DateTime.Now)
    End Sub

    Private Shared Sub AddDosimetric(ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice)
        Dim exposureQuantity = StandardUnits.Second
        ' Exposure in seconds is in [0.01, 2.01) in random mode and 0.21 in fixed mode; the 0.01
        ' floor keeps the later dose-rate division from dividing by zero.
        Dim exposure = If(_random, 0.01 + Rnd() * 2, 0.01 + 0.2)

        AddDoubleItem(manipulator, ItemTypes.Duration, Sensors.Digitizer, device, exposure, exposureQuantity)

        ' All three sensors share this one exposure, so their rates differ only through their
        ' doses.
        AddDosimetric(manipulator, device, Sensors.Multi, exposure)
        AddDosimetric(manipulator, device, Sensors.IonChamber, exposure)
        AddDosimetric(manipulator, device, Sensors.DoseDiode, exposure)
    End Sub

    Private Shared Sub AddDosimetric(
            ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice,
            ByVal sensorType As SensorType, ByVal exposureTime As Double)
        Dim gray = New UnitWithExponent(StandardUnits.Gray)
        Dim persecond = New UnitWithExponent(StandardUnits.Second, -1)

        ' The rate unit is gray times second to the power -1, that is Gy/s.
        Dim rateQuantity = New Unit(gray, persecond)
        ' In random mode each sensor draws its own dose in [0, 0.1) Gy. In fixed mode every sensor
        ' gets 0.04 Gy, so the rate is 0.04 / 0.21 ≈ 0.19 Gy/s.
        Dim dose = If(_random, Rnd()/10, 0.04)
        Dim rate = dose/exposureTime

        AddDoubleItem(manipulator, ItemTypes.Dose, sensorType, device, dose, StandardUnits.Gray)
        AddDoubleItem(manipulator, ItemTypes.DoseRate, sensorType, device, rate, rateQuantity)
    End Sub

    ''' <summary>
    ''' Stores a double together with its unit; the precision defaults to 4 when the caller gives
    ''' none.
    ''' </summary>
    Private Shared Sub AddDoubleItem(ByVal manipulator As MeasurementManipulator, ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal device As MeasurementDevice, ByVal value As Double, ByVal unit As AtomUnit, Optional ByVal precision As Integer = 4)
        Dim identifier = New MeasurementItemIdentifierTriple(itemType, sensorType, device.DeviceType)
        manipulator.GetOrCreateItemWithValueType(identifier, device, GetType(ValueOfDouble), precision, unit).Result.SetData(
            value)
    End Sub

    Private Shared Sub AddIntegerItem(ByVal manipulator As MeasurementManipulator, ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal device As MeasurementDevice, ByVal value As Integer)
        Dim identifier = New MeasurementItemIdentifierTriple(itemType, sensorType, device.DeviceType)
        ' The DirectCast throws InvalidCastException if the manipulator returns a value that is
        ' not a ValueOfInteger.
        Dim integerValue = DirectCast(manipulator.GetOrCreateItemWithValueType(identifier, device, GetType(ValueOfInteger)).Result, ValueOfInteger)
        integerValue.SetData(value)
    End Sub

    Private Shared Sub AddkV(
                    ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice)
        Dim kV = New Unit("Volt", "V")
        ' The base value is in volts: [40, 110040) in random mode and 22040 in fixed mode.
        Dim valueBase = If(_random, 40.0 + Rnd()*110*1000.0, 22040)
        ' Each of the four readings gets its own spread from Uncertainty, so they differ in random
        ' mode. In fixed mode all four are 1.04 × 22040 = 22921.6 V.
        Dim average = Uncertainty(valueBase)
        Dim ppv = Uncertainty(valueBase)
        Dim fftAvgKV = Uncertainty(valueBase)
        Dim peak = Uncertainty(valueBase)
        ' Bases of 100000 V or more get 4 significant digits and smaller ones get 3, so the fixed
        ' base gets 3.
        Dim signifcantDigits = If(valueBase >= 100000, 4, 3)

        AddDoubleItem(manipulator, ItemTypes.KVAverage, Sensors.Multi, device, average, kV, signifcantDigits)
        AddDoubleItem(manipulator, ItemTypes.KVPPV, Sensors.Multi, device, ppv, kV, signifcantDigits)
        AddDoubleItem(manipulator, ItemTypes.KiloVoltPeak, Sensors.Multi, device, peak, kV, signifcantDigits)
        AddDoubleItem(manipulator, ItemTypes.KVFftAveragekV, Sensors.Multi, device, fftAvgKV, kV,
                      signifcantDigits)

        Dim thickness = New Unit(StandardUnits.Meter.ToUnitWithExponent())
        ' Filtration 0.012 m and HVL 0.004 m are stored in meters and are the same in both modes.
        Dim attenuation = 12.0*1/1000
        Dim alu_hvl = 4.0*1/1000
        AddDoubleItem(manipulator, ItemTypes.Filtration, Sensors.Multi, device, attenuation, thickness)
        AddDoubleItem(manipulator, ItemTypes.HVL, Sensors.Multi, device, alu_hvl, thickness)
    End Sub

    Private Shared Function Uncertainty(ByVal baseValue As Double) As Double
        ' In random mode the base is scaled by a factor in [0.9, 1.1); in fixed mode it is always
        ' scaled by 1.04.
        Return If(_random, (0.9 + Rnd()*0.2)*baseValue, 1.04*baseValue)
    End Function

    Private Shared Sub AddWave(
                    ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice)
        ' Both waves are read and parsed from embedded resources again on every call; nothing is
        ' cached.
        Dim doseWave As ValueOfWave = Talbelia.Devices.DummyMeasurementFactoryWaves.GetDoseRateWave_kVAbschmierer
        Dim kV As ValueOfWave = Talbelia.Devices.DummyMeasurementFactoryWaves.GetkVWave_kVAbschmierer

        AddWaveItem(manipulator, ItemTypes.DoseRateWave, Sensors.Multi, device, doseWave)
        AddWaveItem(manipulator, ItemTypes.KVWave, Sensors.Multi, device, kV)
    End Sub

    Private Shared Sub AddWaveItem(ByVal manipulator As MeasurementManipulator, ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal device As MeasurementDevice, ByVal wave As ValueOfWave)
        Dim identifier = New MeasurementItemIdentifierTriple(itemType, sensorType, device.DeviceType)
        ' The value type, significant digits and unit all come from the loaded wave, so the stored
        ' item matches whatever the wave carries.
        manipulator.GetOrCreateItemWithValueType(identifier, device, wave.GetType(), wave.SignificantDigits, wave.Unit).Result.SetData(
            wave.Data)
    End Sub

    Private Shared Sub AddSensorInfos(
                    ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice)
        ' The calibration title is always the string "Standard" on the Multi sensor.
        AddStringItem(manipulator, ItemTypes.CalibrationTitle, Sensors.Multi, device, "Standard")
    End Sub


    ''' <summary>
    ''' Builds a minimal result on a fresh DummyMeasurementDevice: state Finished, health Fault,
    ''' start time now and duration 0.3 s, with no dose, kV or wave items. It neither reads nor
    ''' changes _random.
    ''' </summary>
    Public Shared Function CreateBasicResults() As SingleMeasurement
        Dim result = New SingleMeasurement()
        Dim device = New DummyMeasurementDevice(New DeviceInfo("00000")) 
        Dim manipulator = New MeasurementManipulator(result)

        SetStandardState(manipulator)
        SetStandardHealth(manipulator)
        SetStandardDateTime(manipulator, device)
        SetStandardDuration(manipulator, device)
        Return result
    End Function

    Private Shared Sub SetStandardState(ByVal manipulator As MeasurementManipulator)
        manipulator.SetState(MeasurementState.Finished)
    End Sub

    Private Shared Sub SetStandardHealth(ByVal manipulator As MeasurementManipulator)
        manipulator.SetHealth(MeasurementHealth.Fault)
    End Sub

    Private Shared Sub SetStandardDateTime(ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice)
        SetStartDateTime(System.DateTime.Now, manipulator, device)
    End Sub

    ''' <summary>
    ''' Public so callers can give any manipulator a chosen start time, stored as a DateTime item on
    ''' the Digitizer sensor for the device's type.
    ''' </summary>
    Public Shared Sub SetStartDateTime(ByVal startTime As DateTime, ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice)
        Dim identifier = New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, device.DeviceType)
        Dim item = New MeasurementItem(device, identifier)

        manipulator.GetOrCreateItemWithValueType(item, GetType(ValueOfDateTime)).Result.SetData(startTime)
    End Sub

    Private Shared Sub SetStandardDuration(
                    ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice)
        SetDuration(0.3, manipulator, device)
    End Sub

    Private Shared Sub SetDuration(
                    ByVal duration As Double, ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice)
        Dim unit = StandardUnits.Second
        AddDoubleItem(manipulator, ItemTypes.Duration, Sensors.Digitizer, device, duration, unit)
    End Sub


    ''' <summary>
    ''' Stores the count as an integer item on the Digitizer sensor; CreateDummyMeasurement always
    ''' passes 13.
    ''' </summary>
    Private Shared Sub SetPulseCount(pulseCount As Integer, ByVal manipulator As MeasurementManipulator, ByVal device As MeasurementDevice)
        AddIntegerItem(manipulator, ItemTypes.PulseCount, Sensors.Digitizer, device, pulseCount)
    End Sub

End Class
