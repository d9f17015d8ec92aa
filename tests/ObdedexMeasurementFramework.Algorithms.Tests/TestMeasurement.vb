Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

''' <summary>
''' Item types, a sensor and the items of a measurement made up for the tests.
''' </summary>
Friend Module TestMeasurement

    Private ReadOnly Labels As New FixedLabelResourceManager()

    Public ReadOnly DoseRateWave As ItemType = NewItemType()
    Public ReadOnly Dose As ItemType = NewItemType()
    Public ReadOnly TriggerSensor As ItemType = NewItemType()
    Public ReadOnly BackgroundThreshold As ItemType = NewItemType()
    Public ReadOnly Duration As ItemType = NewItemType()
    Public ReadOnly Sensor As New SensorType(Guid.NewGuid(), Labels.LabelResource("Sensor"))
    Public ReadOnly Device As New DeviceType(Guid.NewGuid(), Labels.LabelResource("Device"))

    Public Function NewItemType() As ItemType
        Return New ItemType(Guid.NewGuid(), Labels.LabelResource("ItemType"))
    End Function

    Public Function Item(itemType As ItemType, value As ValueBase) As MeasurementItem
        Return New MeasurementItem(value, New MeasurementItemIdentifierTriple(itemType, Sensor, Device))
    End Function

    ''' <summary>
    ''' A dose rate wave item of the given samples, starting at 0.
    ''' </summary>
    Public Function WaveItem(samples As IEnumerable(Of Double), sampleInterval As Double, Optional unit As AtomUnit = Nothing) As MeasurementItem
        Dim data As New WaveData(samples.Select(Function(s) CSng(s)).ToArray(), 0.0, sampleInterval)
        Return Item(DoseRateWave, New ValueOfWave(data, 4, If(unit, StandardUnits.GrayPerSecond)))
    End Function

    ''' <summary>
    ''' n samples, each height where isHigh(index) holds, else 0.
    ''' </summary>
    Public Function Samples(n As Integer, height As Double, isHigh As Func(Of Integer, Boolean)) As IEnumerable(Of Double)
        Return Enumerable.Range(0, n).Select(Function(i) If(isHigh(i), height, 0.0))
    End Function

    Public Function Number(result As MeasurementItem) As Double
        Return DirectCast(result.Result, ValueOfDouble).Data
    End Function

End Module
