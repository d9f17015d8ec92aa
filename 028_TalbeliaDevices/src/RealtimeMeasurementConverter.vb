' Turns one realtime array of digitizer values into measurement results on a SingleMeasurement,
' working on a background task. Convert copies the array, stores the pulse count and measurement,
' then starts ConvertTaskEntry. That method wraps the measurement and runs each sensor step in a
' fixed order. Each step either removes that sensor's results when the configuration marks it
' irrelevant, or writes scaled values read from fixed array indices. A call that comes while a
' conversion is running is dropped, and WaitOnConversion blocks until the running task ends. The
' MultiSensorCorrection is locked on Me because another thread may replace it while the task reads
' it.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Units.StandardUnits
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.BuildingBlocks.Licensing

Public Class RealtimeMeasurementConverter
    
    ''' <summary>
    ''' Both arguments are required; a null one throws before any field is set.
    ''' </summary>
    Public Sub New(byVal configuration as DigitizerRawConfiguration  , device as MeasurementDevice)
        if configuration Is Nothing Then
            throw new ArgumentNullException("configuration")
        End If
        _configuration = configuration
        
        if device Is Nothing Then
            throw new ArgumentNullException("device")
        End If
        _device = device
    End Sub

    ''' <summary>
    ''' Waits in 500 ms slices until IsBusy turns false, logging each slice that times out. If no
    ''' task was ever started, it returns at once. If the task faulted, Task.Wait rethrows its
    ''' exception as an AggregateException.
    ''' </summary>
    Public Sub WaitOnConversion()
        Dim cnt = 0
        Do While IsBusy
            cnt += 1
            Dim finished = _conversionTask.Wait(500)
            If finished Then Exit Do
            Log.Log(LogLevel.Info, "Waited longer than wait time for end of conversion. Loop # {0}.", cnt)
        Loop
    End Sub


    ''' <summary>
    ''' The IsBusy check comes first, so an update that arrives during a conversion is discarded
    ''' without error. _updateCount is raised before the argument checks, so it also counts calls
    ''' that then throw.
    ''' </summary>
    Public Sub Convert(Byval realtime as double (),byVal pulseCount as Integer, measurement as SingleMeasurement)
        If IsBusy Then Return
        _updateCount += 1
        ' At least 15 values are needed; the steps read indices 0 to 13.
        If realtime.Count < 15 Then
            Throw new ArgumentOutOfRangeException("realtime.count", "too small")
        End If
        If measurement Is Nothing Then
            Throw new ArgumentNullException("measurement")
        End If
        ' The array is cloned so the caller can reuse its buffer while the task reads this private
        ' copy.
        _realtime = CType(realtime.Clone(), double())
        _pulseCount = pulseCount
        Me._measurement = measurement
        ' The task is stored so that IsBusy and WaitOnConversion can observe it.
        _conversionTask = Task.Factory.StartNew(AddressOf ConvertTaskEntry)
    End Sub
          

    ''' <summary>
    ''' A fresh wrapper is made around the current measurement on every run. Each step either sets
    ''' or removes its own items, so a reused measurement does not keep results from a sensor that
    ''' has since become irrelevant.
    ''' </summary>
    Private Sub ConvertTaskEntry()
        _wrapper = New MeasurementWrapper(_measurement)
        ConvertTime()
        ConvertLuminance()
        ConvertIlluminance()
        ConvertDoseDiode()
        ConvertIonChamber()
        ConvertClamp()
        ConvertAgmsIfPresent()
        ConvertPulseCount()
    End Sub

    Private Sub ConvertTime()
        ' An irrelevant digitizer removes the duration, so a value from an earlier update does not
        ' stay on the measurement.
        If Not _configuration.IsSensorRelevant(Sensor.Digitizer) Then
            _wrapper.RemoveIfPresent(ItemTypes.Duration)
            Return
        End If
        Dim measuredTime As Double = _realtime(0)
        _wrapper.SetMeasurementResult(ItemTypes.Duration, Sensors.Digitizer, Second, measuredTime)
    End Sub

    Private Sub ConvertLuminance()
        If Not _configuration.IsSensorRelevant(Sensor.LuminanceMeter) Then
            _wrapper.RemoveIfPresent(ItemTypes.LuminanceRate)
            Return
        End If
        ' Luminance and illuminance both read the same aux channel. Only the sensor type in the
        ' configuration decides whether the value is reported in cd/m² or in lux.
        Dim lightRate As Double = GetAuxRate()
        _wrapper.SetMeasurementResult(ItemTypes.LuminanceRate, Sensors.Light, UnitDefinitions.CandelaPerSquareMeter, lightRate)
    End Sub

    ''' <summary>
    ''' Values below 0.017 are forced to 0, and negative values are too. For example, 0.01 gives 0
    ''' and 0.02 stays 0.02.
    ''' </summary>
    Private Function GetAuxRate() As Double
        Dim auxRate As Double = _realtime(AuxRateChannelIndex)
        If auxRate < ZeroThresholdForLight Then
            auxRate = 0
        End If
        Return auxRate
    End Function

    Private Sub ConvertIlluminance()
        If Not _configuration.IsSensorRelevant(Sensor.IlluminanceMeter) Then
            _wrapper.RemoveIfPresent(ItemTypes.IlluminanceRate)
            Return
        End If
        Dim lightRate As Double = GetAuxRate()
        _wrapper.SetMeasurementResult(ItemTypes.IlluminanceRate, Sensors.Light, Lux, lightRate)
    End Sub

    Private Sub ConvertDoseDiode()
        If Not _configuration.IsSensorRelevant(Sensor.DoseDiode) Then
            ' Only items tagged with the dose diode are removed, so ion chamber and multi-sensor
            ' dose results are left alone.
            _wrapper.RemoveIfPresent(ItemTypes.Dose, Sensors.DoseDiode)
            _wrapper.RemoveIfPresent(ItemTypes.DoseRate, Sensors.DoseDiode)
            Return
        End If
        ' Indices 3 and 4 are divided by 1000 into Gray and Gray per second; for example, 2.5
        ' becomes 0.0025 Gy.
        Dim diodeDose As Double = _realtime(3)/1000.0
        Dim diodeDoseRate As Double = _realtime(4)/1000.0
        _wrapper.SetMeasurementResult(ItemTypes.Dose, Sensors.DoseDiode, Gray, diodeDose)
        _wrapper.SetMeasurementResult(ItemTypes.DoseRate, Sensors.DoseDiode, GrayPerSecond, diodeDoseRate)

    End Sub

    Private Sub ConvertIonChamber()
        If Not _configuration.IsSensorRelevant(Sensor.IonChamber) Then
            _wrapper.RemoveIfPresent(ItemTypes.Dose, Sensors.IonChamber)
            _wrapper.RemoveIfPresent(ItemTypes.DoseRate, Sensors.IonChamber)
            Return
        End If
        ' Indices 5 and 6 use the same 1/1000 scaling as the dose diode.
        Dim ionChamberDose As Double = _realtime(5) / 1000.0
        Dim ionChamberDoseRate As Double = _realtime(6) / 1000.0
        _wrapper.SetMeasurementResult(ItemTypes.Dose, Sensors.IonChamber, Gray, ionChamberDose)
        _wrapper.SetMeasurementResult(ItemTypes.DoseRate, Sensors.IonChamber, GrayPerSecond, ionChamberDoseRate)
    End Sub

    Private Sub ConvertClamp()
        If Not _configuration.IsSensorRelevant(Sensor.Clamp) Then
            _wrapper.RemoveIfPresent(ItemTypes.Current, Sensors.mA)
            _wrapper.RemoveIfPresent(ItemTypes.CurrentRate, Sensors.mA)
            Return
      End If
        ' Indices 7 and 8 are scaled by 1/1000 into ampere-seconds and amperes.
        Dim current As Double = _realtime(7) / 1000.0
        Dim currentRate As Double = _realtime(8) / 1000.0
        _wrapper.SetMeasurementResult(ItemTypes.Current, Sensors.mA, UnitDefinitions.AmpereSecond, current)
        _wrapper.SetMeasurementResult(ItemTypes.CurrentRate, Sensors.mA, Ampere, currentRate)
    End Sub

    ''' <summary>
    ''' Relevance of the kV stack decides whether all eight multi-sensor items are written or
    ''' removed.
    ''' </summary>
    Protected Sub ConvertAgmsIfPresent()
        If Not _configuration.IsSensorRelevant(Sensor.kVStack) Then
            RemoveAllAgmsResults()
            Return
        End If
        ConvertAgms()
    End Sub

    Private Sub ConvertAgms()
        ' Index 9 is multiplied by 1000 into volts; for example, 80 becomes 80000 V.
        Dim voltage As Double = _realtime(9) * 1000
        Dim filtration As Double = GetFiltration()
        ' The HVL in meters is also what the corrector below is built from, so it must be
        ' converted before the lock.
        Dim hvlInMeters As Double = _realtime(11) / 1000.0
        Dim doseInGy As Double = _realtime(12) / 1000.0
        Dim doseInGyPerSecond As Double = _realtime(13) / 1000.0


        Dim currentKvAverage As Double
        Dim currentDose As Double
        Dim currentDoseRate As Double
        Dim currentHvl As Double
        ' The lock matches the MultiSensorCorrection property, so all four values come from the
        ' same correction object even if a setter runs at the same time.
        SyncLock Me
            Dim corrector = New MultiSensorCorrector(_multiSensorCorrection, hvlInMeters)
            currentKvAverage = corrector.CorrectVoltage(voltage)
            currentDose = corrector.CorrectDose(doseInGy)
            ' The dose rate goes through CorrectDose as well; there is no separate rate
            ' correction.
            currentDoseRate = corrector.CorrectDose(doseInGyPerSecond)
            currentHvl = corrector.CorrectHVL(hvlInMeters)
        End SyncLock
        _wrapper.SetMeasurementResult(ItemTypes.Dose, _sensorTypeMulti, Gray, currentDose)
        _wrapper.SetMeasurementResult(ItemTypes.DoseRate, _sensorTypeMulti, GrayPerSecond, currentDoseRate)
        ' In dose-only mode the method returns after the two dose items. kV, filtration and HVL
        ' items written by an earlier update are not removed here.
        If _multiSensorCorrection.IsShowDoseOnlyEnabled Then
            Return
        End If        
        _wrapper.SetMeasurementResult(ItemTypes.KVAverage, _sensorTypeMulti, UnitDefinitions.Volt, currentKvAverage)
        _wrapper.SetMeasurementResult(ItemTypes.Filtration, _sensorTypeMulti, Meter, filtration)
        _wrapper.SetMeasurementResult(ItemTypes.HVL, _sensorTypeMulti, Meter, currentHvl)
        ' The same corrected average is written to the peak-practical, peak and FFT-average kV
        ' items.
        _wrapper.SetMeasurementResult(ItemTypes.KVPPV, _sensorTypeMulti, UnitDefinitions.Volt, currentKvAverage)
        _wrapper.SetMeasurementResult(ItemTypes.KiloVoltPeak, _sensorTypeMulti, UnitDefinitions.Volt, currentKvAverage)
        _wrapper.SetMeasurementResult(ItemTypes.KVFftAveragekV, _sensorTypeMulti, UnitDefinitions.Volt, currentKvAverage)
    End Sub

    ''' <summary>
    ''' For mammography with a non-aluminium filter, index 10 is divided by 1e6; otherwise it is
    ''' divided by 1000. For example, 30 gives 3e-5 m in the first case and 0.03 m in the second.
    ''' </summary>
    Private Function GetFiltration() As Double
        Dim filtration As Double
        Dim calibration As KVStackCalibration = _configuration.kVCalibration
        If calibration.Modality = Modality.Mammo AndAlso calibration.FilterMaterial <> AnodeFilterMaterial.Al Then
            filtration = _realtime(10) / 1000000.0
        Else
            filtration = _realtime(10) / 1000.0
        End If
        Return filtration
    End Function

    ''' <summary>
    ''' These eight items are exactly the set ConvertAgms can write, including the multi-sensor dose
    ''' and dose rate.
    ''' </summary>
    Private Sub RemoveAllAgmsResults()
        _wrapper.RemoveIfPresent(ItemTypes.KVAverage, _sensorTypeMulti)
        _wrapper.RemoveIfPresent(ItemTypes.Filtration, _sensorTypeMulti)
        _wrapper.RemoveIfPresent(ItemTypes.HVL, _sensorTypeMulti)
        _wrapper.RemoveIfPresent(ItemTypes.Dose, _sensorTypeMulti)
        _wrapper.RemoveIfPresent(ItemTypes.DoseRate, _sensorTypeMulti)
        _wrapper.RemoveIfPresent(ItemTypes.KVPPV, _sensorTypeMulti)
        _wrapper.RemoveIfPresent(ItemTypes.KiloVoltPeak, _sensorTypeMulti)
        _wrapper.RemoveIfPresent(ItemTypes.KVFftAveragekV, _sensorTypeMulti)
    End Sub

    ''' <summary>
    ''' A count of 0 or 1 writes nothing and does not remove a pulse count that is already on the
    ''' measurement.
    ''' </summary>
    Private Sub ConvertPulseCount()
        Dim pulseCount As Double = _pulseCount
        If pulseCount <= 1 Then Return
        _wrapper.SetMeasurementResult(ItemTypes.PulseCount, Sensors.Digitizer, Empty, pulseCount)
    End Sub

    Protected _realtime As Double()
    Private Const AuxRateChannelIndex As Integer = 2
    Private Const ZeroThresholdForLight As Double = 0.017
    ''' <summary>
    ''' Shared, so it counts accepted Convert calls across every instance.
    ''' </summary>
    Private Shared _updateCount As Integer
    Private Shared ReadOnly Log As Logger = new Logger("Talbelia.Devices.RealtimeMeasurementConverter")

#Region "Fields"
    Private ReadOnly _configuration As DigitizerRawConfiguration
    Private _pulseCount as integer
    Private _measurement As SingleMeasurement
    Private ReadOnly _device As Obdedex.MeasurementFramework.Device.MeasurementDevice
    Private _wrapper As MeasurementWrapper
    ''' <summary>
    ''' It starts as an empty correction, so ConvertAgms has an object to use before the property is
    ''' ever set.
    ''' </summary>
    Private _multiSensorCorrection As MultiSensorCorrection = EmptyMultiSensorCorrection.CreateEmpty()
    Private _conversionTask As Task
    Private _sensorTypeMulti As SensorType = Sensors.Multi
#End Region

    ''' <summary>
    ''' It is false before the first Convert. A faulted or canceled task counts as completed, so it
    ''' reads false then too.
    ''' </summary>
    Public ReadOnly Property IsBusy() As Boolean
        Get
            If _conversionTask Is Nothing Then Return False
            Return Not _conversionTask.IsCompleted
        End Get
    End Property

    ''' <summary>
    ''' Both the getter and the setter lock on Me, the same lock ConvertAgms holds while it applies
    ''' the correction.
    ''' </summary>
    Public Property MultiSensorCorrection() As MultiSensorCorrection
        Get
            SyncLock Me
                Return _multiSensorCorrection
            End SyncLock
        End Get
        Set(ByVal corrector As MultiSensorCorrection)
            SyncLock Me
                _multiSensorCorrection = corrector
            End SyncLock
        End Set
    End Property
End Class
