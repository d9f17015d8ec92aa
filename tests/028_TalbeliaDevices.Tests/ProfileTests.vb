Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.Devices.CommonTypes.Profiles

Public Class ProfileTests

    ''' <summary>
    ''' The distinct sensors of the profile's items, including any placeholder sensors the profile
    ''' holds.
    ''' </summary>
    Private Shared Function SensorsIn(profile As ViewingProfile) As IEnumerable(Of SensorType)
        Return profile.Items.Select(Function(t) t.SensorType).Distinct().ToList()
    End Function

    ''' <summary>
    ''' Any name other than the two listed falls to Multi, which is how the "Multi" case is mapped.
    ''' </summary>
    Private Shared Function SensorNamed(name As String) As SensorType
        Select Case name
            Case "IonChamber" : Return Sensors.IonChamber
            Case "DAPChamber" : Return Sensors.DAPChamber
            Case Else : Return Sensors.Multi
        End Select
    End Function

    ''' <summary>
    ''' For a measurement of one sensor, both mappers give a profile that shows that sensor's
    ''' readings and none of the other dose sensors'.
    ''' </summary>
    <Theory>
    <InlineData("IonChamber")>
    <InlineData("DAPChamber")>
    <InlineData("Multi")>
    Public Sub MappersGiveTheProfileOfTheMeasuredSensor(sensorName As String)
        Dim sensor = SensorNamed(sensorName)
        ' The dose sensors that were not measured; none of them may appear in the profile.
        Dim others = {Sensors.IonChamber, Sensors.DAPChamber, Sensors.Multi}.Where(Function(s) Not s.Equals(sensor))

        ' The cast on the first element gives the array the base mapper type, so both mappers fit
        ' in it.
        For Each mapper As MeasurementPropertiesToProfileMapper In {CType(New ListViewProfileMapper(), MeasurementPropertiesToProfileMapper), New MeasureViewProfileMapper()}
            ' The mode stays fixed at NonFluoroNonMammo, so only the measured sensor varies
            ' between cases.
            Dim shown = SensorsIn(mapper.GetProfile(MeasurementCharacteristic.NonFluoroNonMammo, {sensor}))
            Assert.Contains(sensor, shown)
            Assert.DoesNotContain(shown, Function(s) others.Contains(s))
        Next
    End Sub

    ''' <summary>
    ''' Every reading of the automatic profiles, but the index and the Empty places, comes from a
    ''' measured sensor, the digitizer or none, and is one that its sensor reports.
    ''' </summary>
    <Theory>
    <InlineData(MeasurementCharacteristic.NonFluoroNonMammo, "Multi DLPChamber")>
    <InlineData(MeasurementCharacteristic.NonFluoroNonMammo, "Multi DLPChamber mA DoseDiode")>
    <InlineData(MeasurementCharacteristic.NonFluoroNonMammo, "Multi DAPChamber mA DoseDiode")>
    <InlineData(MeasurementCharacteristic.NonFluoroNonMammo, "Multi DLPChamber mA Dynalyzer")>
    <InlineData(MeasurementCharacteristic.NonFluoroNonMammo, "Multi DAPChamber mA Dynalyzer")>
    <InlineData(MeasurementCharacteristic.FluoroNonMammo, "Multi DAPChamber")>
    <InlineData(MeasurementCharacteristic.FluoroNonMammo, "Multi mA DAPCheckPlus")>
    Public Sub ProfilesShowReadingsOfTheMeasuredSensors(mode As MeasurementCharacteristic, names As String)
        ' Resolves each name through a shared property of Sensors by reflection. An unknown name
        ' makes GetProperty return Nothing, and the GetValue call then fails.
        Dim measured = names.Split(" "c).Select(Function(n) CType(GetType(Sensors).GetProperty(n).GetValue(Nothing), SensorType)).ToArray()
        ' Besides the measured sensors, readings may come from the digitizer or from the Null
        ' sensor.
        Dim allowed = measured.Concat({Sensors.Digitizer, Sensors.Null}).ToList()

        For Each mapper As MeasurementPropertiesToProfileMapper In {CType(New ListViewProfileMapper(), MeasurementPropertiesToProfileMapper), New MeasureViewProfileMapper()}
            ' Places whose item type is Empty or whose sensor is EmptySensor are skipped, because
            ' they hold no reading.
            For Each t In mapper.GetProfile(mode, measured).Items.Where(Function(i) Not i.ItemType.Equals(ItemTypes.Empty) AndAlso Not i.SensorType.Equals(StandardSensorTypes.EmptySensor))
                ' Used as the failure message, so a failing assertion names the mapper and the
                ' offending item and sensor pair.
                Dim reading = $"{mapper.GetType().Name}: {t.ItemType} from {t.SensorType}"
                Assert.True(allowed.Contains(t.SensorType), reading)
                ' The item type must appear in that sensor's list in SensorItemTypeDefinitions,
                ' that is, among the items the sensor reports.
                Assert.True(SensorItemTypeDefinitions.SensorItemTypes.ItemIDictionary(t.SensorType).Contains(t.ItemType), reading)
            Next
        Next
    End Sub

    <Fact>
    Public Sub ListAutoProfileHoldsTheBasicDigitizerItems()
        ' StartTime, Duration and TotalPulseCount must each be present with the digitizer as their
        ' sensor.
        Dim items = ProfileDefinitionGenerator.CreateListAutoProfile().Items

        Assert.Contains(items, Function(t) t.ItemType.Equals(ItemTypes.StartTime) AndAlso t.SensorType.Equals(Sensors.Digitizer))
        Assert.Contains(items, Function(t) t.ItemType.Equals(ItemTypes.Duration) AndAlso t.SensorType.Equals(Sensors.Digitizer))
        Assert.Contains(items, Function(t) t.ItemType.Equals(ItemTypes.TotalPulseCount) AndAlso t.SensorType.Equals(Sensors.Digitizer))
    End Sub

End Class
