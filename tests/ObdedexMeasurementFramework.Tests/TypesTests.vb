Imports System.Globalization
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Settings
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Xunit

''' <summary>
''' Covers identity and lookup rules of the type layer. Triples act as one dictionary key when their
''' item and sensor type ids match, whatever their labels or categories. Label resources resolve
''' standard labels and fall back to the key when nothing is found. ItemTypesDictionary keeps
''' insertion order of sensors and of item types per sensor when frozen into a read-only copy.
''' </summary>
Public Class TypesTests

    <Fact>
    Public Sub TriplesWithEqualIdsAreOneDictionaryKey()
        Dim labels = New FixedLabelResourceManager()
        Dim itemId = Guid.NewGuid()
        Dim sensorId = Guid.NewGuid()
        Dim first = New MeasurementItemIdentifierTriple(New ItemType(itemId, labels.LabelResource("a"), StandardItemTypeCategories.Main), New SensorType(sensorId, labels.LabelResource("b")), StandardDeviceTypes.Empty)
        ' Same ids as first but other labels, no category and DeviceType.Empty() instead of
        ' StandardDeviceTypes.Empty.
        Dim second = New MeasurementItemIdentifierTriple(New ItemType(itemId, labels.LabelResource("c")), New SensorType(sensorId, labels.LabelResource("d")), DeviceType.Empty())
        Dim other = New MeasurementItemIdentifierTriple(first.ItemType, New SensorType(Guid.NewGuid(), labels.LabelResource("b")), StandardDeviceTypes.Empty)

        Dim items As New Dictionary(Of MeasurementItemIdentifierTriple, Integer) From {{first, 1}}
        ' Overwrites first's entry because the triples match by id. "other" differs in its sensor
        ' id and adds a second key.
        items(second) = 2
        items(other) = 3

        Assert.Equal(2, items.Count)
        ' Looking up with first returns the value stored through second.
        Assert.Equal(2, items(first))
        ' An item type made without a category is in none of the standard ones.
        Assert.NotSame(StandardItemTypeCategories.Flag, second.ItemType.Category)
        Assert.NotNull(second.ItemType.Category)
    End Sub

    <Fact>
    Public Sub LabelsResolveWhenReadInTheSharedCulture()
        Dim vf = StandardItemTypes.VirtualMeasurementFlag
        ' The standard flag type resolves its label, and its short label equals the long one.
        Assert.Equal("Virtual Measurement Flag", vf.LabelResource.Label)
        Assert.Equal(vf.LabelResource.Label, vf.LabelResource.LabelShort)
        Assert.Same(StandardItemTypeCategories.Flag, vf.Category)

        ' Culture is shared state, so the previous value is saved and restored in Finally for
        ' other tests.
        Dim previous = LabelResourceManager.Culture
        Try
            LabelResourceManager.Culture = New CultureInfo("de-DE")
            ' With the shared culture set to de-DE, the category label still reads "Main".
            Assert.Equal("Main", StandardItemTypeCategories.Main.LabelResource.Label)
        Finally
            LabelResourceManager.Culture = previous
        End Try

        Dim missing = New LabelResourceManager(GetType(TypesTests)).LabelResource("NoSuchKey")
        ' An unknown key yields the key itself as its label instead of failing.
        Assert.Equal("NoSuchKey", missing.Label)
    End Sub

    <Fact>
    Public Sub ItemTypesDictionaryKeepsSensorAndItemOrder()
        Dim labels = New FixedLabelResourceManager()
        Dim s1 = New SensorType(Guid.NewGuid(), labels.LabelResource("s1"))
        Dim s2 = New SensorType(Guid.NewGuid(), labels.LabelResource("s2"))
        Dim builder = New ItemTypesDictionary()
        builder.Add(s2, StandardItemTypes.StartTime)
        builder.Add(s1, StandardItemTypes.MeasurementId)
        builder.Add(s2, StandardItemTypes.TimePoint)

        Dim fixedCopy = ReadOnlyItemTypesDictionary.Create(builder)

        ' Sensors come out in the order first added, s2 before s1, even though s2 got another item
        ' later.
        Assert.Equal({s2, s1}, fixedCopy.Keys.ToArray())
        Assert.Equal({StandardItemTypes.StartTime, StandardItemTypes.TimePoint}, fixedCopy.ItemIDictionary(s2).ToArray())
        ' A sensor with no entries gives an empty list rather than a missing-key error.
        Assert.Empty(fixedCopy.ItemIDictionary(SensorType.Empty()))
    End Sub

End Class
