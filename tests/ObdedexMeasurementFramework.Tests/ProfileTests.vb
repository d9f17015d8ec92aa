Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Xunit

''' <summary>
''' Tests how viewing profiles are chosen, shown and stored. A test mapper supplies a table from
''' measurement mode plus sensor set to a one-row layout, a list of sensors ignored in matching, and
''' two fallback layouts. AutomaticProfileAdjuster combines the mapper with an evaluator that reads
''' a measurement's modality text and duration, then rewrites an AutoProfile in place. Another test
''' pairs a measurement with a custom profile to see the shown results follow edits on either side.
''' The last one round-trips a profile collection through DataContractSerializer.
''' </summary>
Public Class ProfileTests

    Private Shared ReadOnly Dose As New ItemType(New Guid("11111111-0000-0000-0000-000000000011"), Nothing, StandardItemTypeCategories.Main)
    Private Shared ReadOnly KVp As New ItemType(New Guid("11111111-0000-0000-0000-000000000012"), Nothing, StandardItemTypeCategories.Main)
    Private Shared ReadOnly KVAverage As New ItemType(New Guid("11111111-0000-0000-0000-000000000013"), Nothing, StandardItemTypeCategories.Main)
    Private Shared ReadOnly Duration As New ItemType(New Guid("11111111-0000-0000-0000-000000000014"), Nothing, StandardItemTypeCategories.Main)
    Private Shared ReadOnly Modality As New ItemType(New Guid("11111111-0000-0000-0000-000000000015"), Nothing, StandardItemTypeCategories.SensorInfo)
    Private Shared ReadOnly Multi As New SensorType(New Guid("22222222-0000-0000-0000-000000000011"), Nothing)
    Private Shared ReadOnly Diode As New SensorType(New Guid("22222222-0000-0000-0000-000000000012"), Nothing)
    Private Shared ReadOnly Digitizer As New SensorType(New Guid("22222222-0000-0000-0000-000000000013"), Nothing)
    Private Shared ReadOnly Device As New DeviceType(New Guid("33333333-0000-0000-0000-000000000011"), Nothing)

    ''' <summary>
    ''' A device mapper as the device layer writes them: a table of modes and sensor sets.
    ''' </summary>
    Private Class TestMapper
        Inherits MeasurementPropertiesToProfileMapper

        Public Sub New()
            ' The asserts compare against triples built with Device, so the DeviceType used in the
            ' layouts below is the one passed here.
            MyBase.New(Device)
        End Sub

        ''' <summary>
        ''' Lays the triples out in a single row with one column each, so "multi+diode" has two
        ''' columns, matching the Columns check in the adjuster test.
        ''' </summary>
        Public Shared Function Layout(name As String, ParamArray triples As MeasurementItemIdentifierTriple()) As ViewingProfile
            Dim data As New ViewingProfileData(name)
            data.Items.AddOrSetRange(triples)
            data.ColumnCount = triples.Length
            data.RowCount = 1
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Each key is a mode plus a sensor list. The adjuster test passes Diode and Multi in the
        ''' opposite order and still gets the first entry, so list order does not affect the match.
        ''' </summary>
        Protected Overrides Function InitProfileMap() As Dictionary(Of ModeSensorsTupel, ViewingProfile)
            Return New Dictionary(Of ModeSensorsTupel, ViewingProfile) From {
                {New ModeSensorsTupel With {.SensorMode = MeasurementCharacteristic.Normal, .SensorList = New List(Of SensorType) From {Multi, Diode}},
                 Layout("multi+diode", New MeasurementItemIdentifierTriple(KVp, Multi, DeviceType), New MeasurementItemIdentifierTriple(Dose, Diode, DeviceType))},
                {New ModeSensorsTupel With {.SensorMode = MeasurementCharacteristic.Fluoro, .SensorList = New List(Of SensorType) From {Multi}},
                 Layout("multi fluoro", New MeasurementItemIdentifierTriple(Dose, Multi, DeviceType))}}
        End Function

        ''' <summary>
        ''' Every test measurement carries its duration and modality on Digitizer. Listing Digitizer
        ''' here keeps it out of the sensor set that is matched against the table.
        ''' </summary>
        Protected Overrides Function CreateDontCareSensors() As List(Of SensorType)
            Return New List(Of SensorType) From {Digitizer, StandardSensorTypes.EmptySensor}
        End Function

        ''' <summary>
        ''' Taken when no table entry fits, as for the sensor set holding only Diode at the end of
        ''' the adjuster test.
        ''' </summary>
        Protected Overrides ReadOnly Property FallbackProfile As ViewingProfile
            Get
                Return Layout("fallback", New MeasurementItemIdentifierTriple(Duration, Digitizer, DeviceType))
            End Get
        End Property

        ''' <summary>
        ''' Two items with Dose first, which is what the Mammo case checks.
        ''' </summary>
        Protected Overrides ReadOnly Property FallbackProfileMammo As ViewingProfile
            Get
                Return Layout("fallback mammo", New MeasurementItemIdentifierTriple(Dose, Multi, DeviceType), New MeasurementItemIdentifierTriple(Duration, Digitizer, DeviceType))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Builds a measurement with duration and modality on Digitizer plus one 0.001 Gy dose item per
    ''' given sensor. The dose sensors are what the mapper matches.
    ''' </summary>
    Private Shared Function MeasurementWith(modalityText As String, seconds As Double, ParamArray sensors As SensorType()) As SingleMeasurement
        Dim measurement As New SingleMeasurement()
        Dim manipulator As New MeasurementManipulator(measurement)
        manipulator.GetOrCreateItemWithValue(Duration, Digitizer, Device, New ValueOfDouble(seconds, 4, StandardUnits.Second))
        manipulator.GetOrCreateItemWithValue(Modality, Digitizer, Device, New ValueOfString(modalityText))
        For Each sensor In sensors
            manipulator.GetOrCreateItemWithValue(Dose, sensor, Device, New ValueOfDouble(0.001, 4, StandardUnits.Gray))
        Next
        Return measurement
    End Function

    <Fact>
    Public Sub AdjusterTakesTheMappersProfileForTheMeasurementsSensorsAndFallsBackWhenNoneFits()
        Dim auto As New AutoProfile("Auto")
        Dim autoId = auto.Id
        ' The evaluator is given the modality item type, the text "Mammo" and the duration item
        ' type; the mode decision is made from these items of each measurement.
        Dim adjuster As New AutomaticProfileAdjuster(auto, New TestMapper(), New MeasurementCharacteristicEvaluator(Modality, "Mammo", Duration))
        ' Replaces KVp in a chosen layout with KVAverage. This is why the first triple of
        ' "multi+diode" comes out as KVAverage.
        adjuster.PreferredItemTypes.Add(KVp, KVAverage)

        ' Sensors in another order than the table's; the digitizer plays no part.
        adjuster.AdjustProfileToMeasurement(MeasurementWith("General", 0.5, Diode, Multi))
        Assert.Equal({New MeasurementItemIdentifierTriple(KVAverage, Multi, Device), New MeasurementItemIdentifierTriple(Dose, Diode, Device)}, auto.Items)
        Assert.Equal(2, auto.Columns)
        ' The adjuster rewrites the given AutoProfile rather than replacing it, so its id stays
        ' the same across adjustments.
        Assert.Equal(autoId, auto.Id)

        ' A long exposure is a fluoroscopy.
        adjuster.AdjustProfileToMeasurement(MeasurementWith("General", 12.0, Multi))
        ' With 12 s the Fluoro entry for Multi alone is used, giving its single Dose triple.
        Assert.Equal({New MeasurementItemIdentifierTriple(Dose, Multi, Device)}, auto.Items)

        ' With modality text "Mammo" and no normal-mode entry for Multi alone, the result is the
        ' mammography fallback.
        adjuster.AdjustProfileToMeasurement(MeasurementWith("Mammo", 0.5, Multi))
        Assert.Equal(2, auto.Items.Count)
        Assert.Equal(Dose, auto.Items(0).ItemType)

        ' Only a sensor set is given and no measurement. {Diode} matches no entry, so the plain
        ' fallback layout is used.
        adjuster.AdjustProfileToSensors({Diode}, Nothing)
        Assert.Equal({New MeasurementItemIdentifierTriple(Duration, Digitizer, Device)}, auto.Items)
    End Sub

    <Fact>
    Public Sub PairShowsTheProfilesResultsOfTheMeasurementAndFollowsChanges()
        Dim measurement = MeasurementWith("General", 0.5, Multi)
        Dim profile As New CustomProfile(New ViewingProfileData("mine"))
        ' The first triple names the Diode sensor, which the measurement does not yet have.
        profile.ResetItems({New MeasurementItemIdentifierTriple(Dose, Diode, Device), New MeasurementItemIdentifierTriple(Dose, Multi, Device)})
        Dim pair As New MeasurementDisplayProfilePair() With {.Measurement = measurement, .Profile = profile}
        Dim changes = 0
        ' Counts only notifications for ProfileMeasurementItems; other property changes of the
        ' pair are ignored.
        AddHandler pair.PropertyChanged, Sub(s, e) If e.PropertyName = NameOf(pair.ProfileMeasurementItems) Then changes += 1

        ' A triple missing from the measurement keeps its slot and shows as ValueEmpty, so
        ' positions stay aligned with the profile.
        Assert.IsType(Of ValueEmpty)(pair.ProfileMeasurementItems.Items()(0).Result)
        Assert.Equal(0.001, pair.ProfileMeasurementItems.Items()(1).Result.Data)

        ' The new item is added to the measurement after pairing, and the pair picks it up without
        ' being reassigned.
        Call New MeasurementManipulator(measurement).GetOrCreateItemWithValue(Dose, Diode, Device, New ValueOfDouble(0.004, 4, StandardUnits.Gray))
        Assert.Equal(0.004, pair.ProfileMeasurementItems.Items()(0).Result.Data)

        ' The triple is replaced at its position, so slot 0 now shows the 0.5 s duration from
        ' Digitizer.
        profile.ChangeItemType(New MeasurementItemIdentifierTriple(Dose, Diode, Device), Duration, Digitizer, Device)
        Assert.Equal(0.5, pair.ProfileMeasurementItems.Items()(0).Result.Data)
        profile.Rows = 2
        profile.Columns = 2
        ' The count follows rows times columns, 2 × 2 = 4, not the two triples in the profile.
        Assert.Equal(4, pair.ProfileMeasurementItems.Count)
        ' Only a lower bound is checked, so additional notifications from the layout setters do
        ' not fail the test.
        Assert.True(changes >= 3)
    End Sub

    <Fact>
    Public Sub CustomProfilesAreSavedAndReadBack()
        Dim data As New ViewingProfileData("mine")
        data.Items.Add(New MeasurementItemIdentifierTriple(StandardItemTypes.StartTime, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))
        data.Items.Add(New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))
        Dim profiles As New ViewingProfileCollection From {New CustomProfile(data) With {.Rows = 1, .Columns = 2}, New AutoProfile("Auto")}
        Dim serializer As New Runtime.Serialization.DataContractSerializer(GetType(ViewingProfileCollection), {GetType(ItemTypeCategory)})

        Using stream As New IO.MemoryStream()
            serializer.WriteObject(stream, profiles)
            ' Rewinds the stream written above so ReadObject starts at the beginning.
            stream.Position = 0
            Dim read = CType(serializer.ReadObject(stream), ViewingProfileCollection)

            Dim custom = Assert.IsType(Of CustomProfile)(read(0))
            Assert.Equal("mine", custom.Name)
            ' The profile id survives the round trip along with name, column count and items.
            Assert.Equal(data.Id, custom.Id)
            Assert.Equal(2, custom.Columns)
            Assert.Equal(profiles(0).Items.ToArray(), custom.Items.ToArray())
            ' The read item type is the StandardItemTypes instance itself, not a separate equal
            ' object.
            Assert.Same(StandardItemTypes.StartTime, custom.Items(0).ItemType)
            Assert.IsType(Of AutoProfile)(read(1))
        End Using
    End Sub
End Class
