' Builds the ordered list of identifier triples to show, from fixed entries, from the viewing
' profile's main-category items, and from the main and additional items found in the session's
' measurements. Callers run the Include methods in the order they want; each one appends to the
' shared _triples list. PrioritizeAndSortTriples can then reorder the whole list, and
' PurgeTripleDoubles keeps only the first copy of each repeated triple. Triples exposes the
' result.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Helpers
''' <summary>
''' Returns the relevant triples that should be shown based on the current
''' <see cref="Profiles.ViewingProfile" /> of the <see cref="ListViewModel" /> and
''' the existing <see cref="MeasurementItem" /> in the visible Session
''' </summary>
Friend Class ListTripleBuilder
    ''' <summary>
    ''' May be Nothing, in which case IncludeTriplesFromProfile adds nothing.
    ''' </summary>
    Private ReadOnly _profile As ViewingProfile
    ''' <summary>
    ''' The single list that every Include, sort and purge method reads or rewrites.
    ''' </summary>
    Private ReadOnly _triples As New List(Of MeasurementItemIdentifierTriple)
    ''' <summary>
    ''' The measurements whose main and additional items IncludeTriplesFromSession collects.
    ''' </summary>
    Private ReadOnly _measurements As IEnumerable(Of SingleMeasurement)

    Public ReadOnly Property Triples As IEnumerable(Of MeasurementItemIdentifierTriple)
        Get
            ' Returns the internal list itself rather than a copy, so callers see any later
            ' Include, sort or purge call.
            Return Me._triples
        End Get
    End Property

    ''' <summary>
    ''' Only stores its arguments; no triple exists until an Include method runs.
    ''' </summary>
    Sub New(profile As ViewingProfile, measurementItems As IEnumerable(Of SingleMeasurement))
        _profile = profile
        _measurements = measurementItems
    End Sub

    ''' <summary>
    ''' Adds the IndexTriple
    ''' </summary>
    Public Sub IncludeHierarchicalIndex()
        ' Uses the standard empty sensor and device, so this triple is not tied to any AccuGold
        ' sensor.
        Dim triple = New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty)
        _triples.Add(triple)
    End Sub

    ''' <summary>
    ''' Includes the start time triple
    ''' </summary>
    Public Sub IncludeStartTimeTriple()
        ' Start time is keyed to the Digitizer sensor of the AccuGold USB device.
        Dim triple As New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice)
        _triples.Add(triple)
    End Sub

    ''' <summary>
    ''' Includes the value of extracted states
    ''' </summary>
    Public Sub IncludeExtractedFlag()
        Dim triple As New MeasurementItemIdentifierTriple(StandardItemTypes.VirtualMeasurementFlag, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty)
        _triples.Add(triple)
    End Sub

    ''' <summary>
    ''' Includes triples from currently selected profile
    ''' </summary>
    Public Sub IncludeTriplesFromProfile()
        ' A missing profile adds nothing rather than failing.
        If _profile Is Nothing Then Return
        Dim profileTriplesNoCategory = From triple In _profile.Items
                                       Select triple
        ' Only items whose item type category has the Main category's Id are kept, so
        ' additional-category profile items never appear.
        Dim profileTriples = profileTriplesNoCategory.
            Where(Function(triple) triple.ItemType.Category.Id = StandardItemTypeCategories.Main.Id)
        _triples.AddRange(profileTriples)
    End Sub

    ''' <summary>
    ''' Sorts triples from measurements based on sensortype and main type
    ''' </summary>
    Public Sub IncludeTriplesFromSession()
        ' Steps run in a fixed order: collect unique triples, group them by priority item type,
        ' then group them by sensor.
        Dim sessionMeasurements = MergeSessionMeasurementTriplesIntoList()

        Dim prioritizedSessionTriples = PrioritizeTriples(sessionMeasurements)

        ' Sorting after prioritizing keeps the priority order inside each sensor group, because
        ' Where keeps input order.
        Dim sortedSessionTriples = SortTriplesBySensor(prioritizedSessionTriples)

        _triples.AddRange(sortedSessionTriples)
    End Sub

    Private Function MergeSessionMeasurementTriplesIntoList() As IEnumerable(Of MeasurementItemIdentifierTriple)
        Dim result = New List(Of MeasurementItemIdentifierTriple)
        ' With no measurements the result is an empty list.
        If Not _measurements.Count > 0 Then Return result

        For Each singleMeasurement In _measurements
            ' Distinct removes repeats within one measurement, and GetDisjunctTriples skips
            ' triples already found, so triples keep the order they were first found in. Example:
            ' measurement 1 gives A, B and measurement 2 gives B, C, so the result is A, B, C.
            Dim disCoveredTriples = GetMainAndAdditionalTriplesFromMeasurement(singleMeasurement) _
                                    .Distinct() _
                                    .ToArray()
            Dim extendedResult = GetDisjunctTriples(disCoveredTriples, result)
            result.AddRange(extendedResult)
        Next
        Return result
    End Function

    Private Shared Function GetMainAndAdditionalTriplesFromMeasurement(singleMeasurement As SingleMeasurement) As IEnumerable(Of MeasurementItemIdentifierTriple)
        Dim measurmentTriples As New List(Of MeasurementItemIdentifierTriple)
        ' Main items come before additional items for each measurement.
        Dim mainItems = singleMeasurement.MeasurementItemCollection.Items(StandardItemTypeCategories.Main)
        For Each item In mainItems
            measurmentTriples.Add(item.IdentifierTriple)
        Next
        Dim additionalItems = singleMeasurement.MeasurementItemCollection.Items(StandardItemTypeCategories.Additional)
        For Each item In additionalItems
            measurmentTriples.Add(item.IdentifierTriple)
        Next
        Return measurmentTriples
    End Function

    Private Shared Function GetDisjunctTriples(measurementTriples As IEnumerable(Of MeasurementItemIdentifierTriple),
                                               filterTriples As IEnumerable(Of MeasurementItemIdentifierTriple)) As IEnumerable(Of MeasurementItemIdentifierTriple)

        Dim result As New List(Of MeasurementItemIdentifierTriple)
        For Each triple In measurementTriples
            ' Uses a snapshot of the triples collected so far, compared with Equals.
            If Not ContainsTriple(filterTriples.ToArray, triple) Then
                result.Add(triple)
            End If
        Next
        Return result
    End Function

    Private Shared Function ContainsTriple(triples As IEnumerable(Of MeasurementItemIdentifierTriple), match As MeasurementItemIdentifierTriple) As Boolean
        For Each triple In triples
            If triple.Equals(match) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Sorts triples based on sensortype and main type
    ''' </summary>
    Public Sub PrioritizeAndSortTriples()
        ' The existing entries are replaced by the sorted copy.
        Dim prioritizedSessionTriples = PrioritizeTriples(_triples)

        Dim sortedSessionTriples = SortTriplesBySensor(prioritizedSessionTriples)

        ' The sorted result is a separate list that is already filled, so clearing _triples here
        ' does not empty it.
        _triples.Clear()
        _triples.AddRange(sortedSessionTriples)
    End Sub

    ''' <summary>
    ''' Triples whose item type Id is in listToPrioritize move to the front, grouped in the list's
    ''' order and keeping their input order within each group. All other triples follow in their
    ''' original order. Example: Duration, X, Dose, KiloVoltPeak becomes KiloVoltPeak, Dose,
    ''' Duration, X.
    ''' </summary>
    Private Shared Function PrioritizeTriples(sessionTriples As IEnumerable(Of MeasurementItemIdentifierTriple)) As IEnumerable(Of MeasurementItemIdentifierTriple)
        Dim preSortedList = New List(Of MeasurementItemIdentifierTriple)(sessionTriples)
        Dim sortedSessionTriples = New List(Of MeasurementItemIdentifierTriple)
        Dim listToPrioritize = New List(Of ItemType) From {ItemTypes.KiloVoltPeak, ItemTypes.KVAverage, ItemTypes.KVPPV, ItemTypes.Dose, ItemTypes.TotalDose,
            ItemTypes.DoseRate, ItemTypes.DoseRatioIonChamberDose, ItemTypes.DoseRatioDiodeDose, ItemTypes.DoseRatioKvDose, ItemTypes.DosePermAs, ItemTypes.DoseRatioICByAgms, ItemTypes.DoseRatioDDByAgms, ItemTypes.DoseRatioDDByIC,
            ItemTypes.Duration, ItemTypes.Filtration, ItemTypes.HVL, ItemTypes.DosePerPulse, ItemTypes.KVFftPulseRepitionFrequency, ItemTypes.KVFftPeakRippleFrequency, ItemTypes.KVFftRMSkVNoise, ItemTypes.KVSecond, ItemTypes.CalibrationTitle, ItemTypes.CalibrationTitleRoi1, ItemTypes.CalibrationTitleRoi2, ItemTypes.CalibrationTitleRoi3, ItemTypes.TubeAnode, ItemTypes.TubeFilter
        }
        Dim toRemove = New List(Of MeasurementItemIdentifierTriple)

        For Each forPrioritized In listToPrioritize
            For Each toCheck In preSortedList
                If toCheck.ItemType.Id = forPrioritized.Id Then
                    toRemove.Add(toCheck)
                    sortedSessionTriples.Add(toCheck)
                End If
            Next
        Next
        ' Each matching entry was added to toRemove, so repeated copies of a prioritized triple
        ' are all removed from the remainder.
        For Each removeItem In toRemove
            preSortedList.Remove(removeItem)
        Next
        sortedSessionTriples.AddRange(preSortedList)


        Return sortedSessionTriples
    End Function

    ''' <summary>
    ''' Groups triples by sensor Id in the order Multi, IonChamber, DoseDiode, mA, Digitizer, Light,
    ''' System, Null, keeping the input order inside each group. A triple whose sensor Id matches
    ''' none of these eight is not carried into the result. Example: KiloVoltPeak on Digitizer, Dose
    ''' on DoseDiode, Dose on IonChamber becomes IonChamber Dose, DoseDiode Dose, Digitizer
    ''' KiloVoltPeak.
    ''' </summary>
    Private Shared Function SortTriplesBySensor(sessionTriples As IEnumerable(Of MeasurementItemIdentifierTriple)) As IEnumerable(Of MeasurementItemIdentifierTriple)
        Dim orderedSessionTriples = New List(Of MeasurementItemIdentifierTriple)
        Dim listOfSensors = New List(Of SensorType) From {Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Digitizer, Sensors.Light, Sensors.System, Sensors.Null}
        For Each sensor In listOfSensors
            Dim filteredSessionTriples = sessionTriples.Where(Function(triple) triple.SensorType.Id = sensor.Id)
            orderedSessionTriples.AddRange(filteredSessionTriples)
        Next
        Return orderedSessionTriples
    End Function

    ''' <summary>
    ''' Removes every triples that appears only the first time (in Triples list)
    ''' </summary>
    Public Sub PurgeTripleDoubles()
        ' The first pass records each triple that occurs more than once, once only, without
        ' changing _triples while it is being enumerated.
        Dim removedSessionTriples = New List(Of MeasurementItemIdentifierTriple)
        For Each triple In _triples
            Dim tripleCount = 0
            For Each doubleTriple In _triples
                If triple.Equals(doubleTriple) Then
                    tripleCount += 1
                    If tripleCount > 1 Then
                        If Not removedSessionTriples.Contains(triple) Then
                            removedSessionTriples.Add(triple)
                        End If
                    End If
                End If
            Next
        Next
        For Each triple In removedSessionTriples
            ' Every copy after the first is removed, so the triple keeps its first position.
            ' Example: A, B, A, C, A becomes A, B, C.
            For index As Integer = _triples.Count - 1 To _triples.IndexOf(triple) + 1 Step -1
                ' Walking from the end means RemoveAt shifts only entries that were already
                ' checked. The loop's lower bound is computed once from IndexOf, which finds the
                ' first copy, and that copy is never removed.
                If _triples(index).Equals(triple) Then
                    _triples.RemoveAt(index)
                End If
            Next
        Next
    End Sub

    Public Sub IncludeCommentTriple()
        ' Uses the Null sensor, so after sensor sorting this triple falls in the last listed
        ' group.
        Dim triple As New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceTypes.AccuGoldUsbDevice)
        _triples.Add(triple)
    End Sub

    Public Sub IncludeMeasurementId()
        ' Like the hierarchical index, it uses the standard empty sensor and device.
        Dim triple = New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementId, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty)
        _triples.Add(triple)
    End Sub

    Public Sub IncludeErrorMessage()
        ' Keyed to the Digitizer sensor of the AccuGold USB device, like the start time triple.
        Dim triple = New MeasurementItemIdentifierTriple(ItemTypes.ErrorMessage, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice)
        _triples.Add(triple)
    End Sub

End Class
End Namespace
