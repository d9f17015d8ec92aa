Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Xunit

''' <summary>
''' Tests how a SingleMeasurement is filled and numbered. Writes go through a
''' MeasurementManipulator, which adds or replaces items keyed by the triple of item, sensor and
''' device type, sets state and health, and removes items. The item collection is then queried by
''' triple, by item type and by item type plus sensor. A second test links one measurement to
''' another through a link item. It checks that HierarchicalIndexBuilder numbers the linked
''' measurement below its parent.
''' </summary>
Public Class MeasurementTests

    Private Shared ReadOnly Dose As New ItemType(New Guid("11111111-0000-0000-0000-000000000001"), Nothing, StandardItemTypeCategories.Main)
    Private Shared ReadOnly Comment As New ItemType(New Guid("11111111-0000-0000-0000-000000000002"), Nothing, StandardItemTypeCategories.Additional)
    Private Shared ReadOnly Multi As New SensorType(New Guid("22222222-0000-0000-0000-000000000001"), Nothing)
    Private Shared ReadOnly Diode As New SensorType(New Guid("22222222-0000-0000-0000-000000000002"), Nothing)
    Private Shared ReadOnly Device As New DeviceType(New Guid("33333333-0000-0000-0000-000000000001"), Nothing)

    <Fact>
    Public Sub ManipulatorFillsTheMeasurementAndRaisesItsStateChange()
        ' A new SingleMeasurement already carries its MeasurementId item. That is why the count
        ' below is four for three written items, and why ClearAllExceptId leaves exactly one.
        Dim measurement As New SingleMeasurement()
        Dim states As New List(Of MeasurementState)
        AddHandler measurement.MeasurementStateChanged, Sub(s, e) states.Add(e.NewState)
        ' The manipulator writes into the measurement passed here, so the collection read later is
        ' the same one it filled.
        Dim manipulator As New MeasurementManipulator(measurement)

        manipulator.SetState(MeasurementState.Measuring)
        manipulator.GetOrCreateItemWithValue(Dose, Multi, Device, New ValueOfDouble(0.001, 4, StandardUnits.Gray))
        ' The same triple again replaces the value instead of adding a second item.
        manipulator.GetOrCreateItemWithValue(Dose, Multi, Device, New ValueOfDouble(0.002, 4, StandardUnits.Gray))
        ' Same item and device type but another sensor, so this creates a second Dose item instead
        ' of replacing one.
        manipulator.GetOrCreateItemWithValue(Dose, Diode, Device, New ValueOfDouble(0.003, 4, StandardUnits.Gray))
        ' Creates the item with a result of the requested value type, which SetData then fills
        ' with the note text.
        manipulator.GetOrCreateItemWithValueType(New MeasurementItemIdentifierTriple(Comment, Multi, Device), GetType(ValueOfString)).Result.SetData("note")
        manipulator.SetHealth(MeasurementHealth.Ok)
        ' Both SetState calls reach the handler in order. SetHealth adds nothing to the recorded
        ' list.
        manipulator.SetState(MeasurementState.Finished)

        Dim items = measurement.MeasurementItemCollection
        ' The measurement id plus three items.
        Assert.Equal(4, items.Count)
        Assert.Equal(0.002, CType(items(New MeasurementItemIdentifierTriple(Dose, Multi, Device)).Result, ValueOfDouble).Data)
        ' Querying by item type alone gathers across sensors: the Multi and Diode dose items make
        ' two.
        Assert.Equal(2, items.Items(Dose).Count())
        Assert.Equal(0.003, CType(items.Items(Dose, Diode).Single().Result, ValueOfDouble).Data)
        Assert.Equal("note", items.Items(Comment).Single().Result.Data)
        Assert.True(items.ItemTypes.Contains(StandardItemTypes.MeasurementId))
        Assert.Equal(New MeasurementState() {MeasurementState.Measuring, MeasurementState.Finished}, states.ToArray())
        Assert.Equal(MeasurementState.Finished, measurement.MeasurementState)
        Assert.Equal(MeasurementHealth.Healthy, measurement.MeasurementHealth)

        manipulator.RemoveItem(Dose, Diode, Device)
        Assert.False(items.Contains(New MeasurementItemIdentifierTriple(Dose, Diode, Device)))
        ' Contains answers false for a removed triple, while the indexer throws
        ' KeyNotFoundException for it.
        Assert.Throws(Of KeyNotFoundException)(Function() items(New MeasurementItemIdentifierTriple(Dose, Diode, Device)))

        items.ClearAllExceptId()
        Assert.Equal(StandardItemTypes.MeasurementId, items.Single().IdentifierTriple.ItemType)
        ' GetCompletelyEmpty gives a measurement without even the id item.
        Assert.Empty(SingleMeasurement.GetCompletelyEmpty().MeasurementItemCollection)
    End Sub

    <Fact>
    Public Sub HierarchicalIndicesNumberLinkedMeasurementsUnderTheirParent()
        Dim parent As New SingleMeasurement()
        Dim other As New SingleMeasurement()
        Dim child As New SingleMeasurement()
        ' Reads the id the parent generated for itself, so the child's link can carry the same id.
        Dim parentId = CType(parent.MeasurementItemCollection.Items(StandardItemTypes.MeasurementId).Single().Result, ValueOfMeasurementId).Data
        ' The link item sits under EmptySensor and the empty device type and holds the parent's id
        ' as its value.
        child.MeasurementItemCollection.Add(New MeasurementItem(New ValueOfMeasurementId(New MeasurementId(parentId.Id)),
                                                                New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementLink, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty)))

        ' The child sits before "other" in the array but is numbered under its parent: parent "1",
        ' child "1.1". The next unlinked measurement gets "2", not "3".
        HierarchicalIndexBuilder.BuildHierarchicalIndices({parent, child, other})

        Dim indexOf = Function(m As SingleMeasurement) m.MeasurementItemCollection.Items(StandardItemTypes.MeasurementHierarchicalIndex).Single().Result.Data
        Assert.Equal("1", indexOf(parent))
        Assert.Equal("1.1", indexOf(child))
        Assert.Equal("2", indexOf(other))
    End Sub
End Class
