Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Algorithms
Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Xunit

Public Class ExtractorTests

    Private Shared ReadOnly DoseRateWave As New ItemType(New Guid("11111111-0000-0000-0000-000000000041"), Nothing, StandardItemTypeCategories.Wave)
    Private Shared ReadOnly PeakDoseRate As New ItemType(New Guid("11111111-0000-0000-0000-000000000042"), Nothing, StandardItemTypeCategories.Main)
    Private Shared ReadOnly Duration As New ItemType(New Guid("11111111-0000-0000-0000-000000000043"), Nothing, StandardItemTypeCategories.Main)
    Private Shared ReadOnly Serial As New ItemType(New Guid("11111111-0000-0000-0000-000000000044"), Nothing, StandardItemTypeCategories.SensorInfo)
    Private Shared ReadOnly Multi As New SensorType(New Guid("22222222-0000-0000-0000-000000000041"), Nothing)
    Private Shared ReadOnly Device As New DeviceType(New Guid("33333333-0000-0000-0000-000000000041"), Nothing)

    Private Class Parametrization
        Implements IParametrizeAVirtualMeasurement

        Public ReadOnly Property ItemTypesToCopy As ReadOnlyCollection(Of ItemType) Implements IParametrizeAVirtualMeasurement.ItemTypesToCopy
            Get
                Return New ReadOnlyCollection(Of ItemType)({Serial})
            End Get
        End Property

        Public ReadOnly Property DurationItemType As ItemType Implements IParametrizeAVirtualMeasurement.DurationItemType
            Get
                Return Duration
            End Get
        End Property

        Public ReadOnly Property ParametrizedAlgorithms As ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory) Implements IParametrizeAVirtualMeasurement.ParametrizedAlgorithms
            Get
                Return New ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(
                    {New MeasurementItemFromAlgorithmFactory(New WaveMaxValueAlgorithm(), PeakDoseRate, New WaveAlgorithmInputFactory(New FilterInputIncludeItemTypes(DoseRateWave)))})
            End Get
        End Property
    End Class

    <Fact>
    Public Sub VirtualMeasurementHoldsTheWindowOfItsSource()
        Dim source As New SingleMeasurement()
        Dim manipulator As New MeasurementManipulator(source)
        ' Ten samples 0.1 s apart; the peak (9) lies outside the window.
        Dim samples = New Single() {0, 1, 2, 5, 3, 2, 1, 0, 0, 9}
        manipulator.GetOrCreateItemWithValue(DoseRateWave, Multi, Device, New ValueOfWave(New WaveData(samples, 0.0, 0.1), 4, StandardUnits.GrayPerSecond))
        manipulator.GetOrCreateItemWithValue(Duration, Multi, Device, New ValueOfDouble(1.0, 4, StandardUnits.Second))
        manipulator.GetOrCreateItemWithValue(Serial, Multi, Device, New ValueOfString("AG-1"))

        Dim virtualMeasurement = New MeasurementExtractor(source, New Parametrization()).CreateFromRoi(0.2, 0.5)
        Dim items = virtualMeasurement.MeasurementItemCollection

        Dim wave = CType(items(New MeasurementItemIdentifierTriple(DoseRateWave, Multi, Device)).Result, ValueOfWave).Data
        Assert.Equal(New Single() {2, 5, 3, 2}, wave.Wave)
        Assert.Equal(0.2, wave.StartTime, 6)
        Assert.Equal(0.3, CType(items(New MeasurementItemIdentifierTriple(Duration, Multi, Device)).Result, ValueOfDouble).Data, 6)
        Assert.Equal(5.0, CType(items.Items(PeakDoseRate).Single().Result, ValueOfDouble).Data)
        Assert.Equal("AG-1", items.Items(Serial).Single().Result.Data)
        Assert.True(CType(items.Items(StandardItemTypes.VirtualMeasurementFlag).Single().Result, ValueOfBoolean).Data)
        Assert.Equal(source.MeasurementItemCollection.Items(StandardItemTypes.MeasurementId).Single().Result.Data,
                     items.Items(StandardItemTypes.MeasurementLink).Single().Result.Data)
        Assert.Equal(MeasurementState.Finished, virtualMeasurement.MeasurementState)
    End Sub
End Class
