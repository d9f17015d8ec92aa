' Builds the ordered list of identifier triples (item type, sensor type, device type) that a list
' tab uses for its columns. A caller creates the builder with an optional viewing profile and the
' session's measurements, then calls the Include methods. Each Include method appends to one
' shared list, so the order of the calls is the column order. IncludeTriplesFromSession runs a
' three-step pipeline: it gathers main-category triples across the measurements, moves known item
' types to the front in a fixed order, then groups the result by sensor in a fixed order. Calling
' PurgeTripleDoubles after the appends keeps only the first occurrence of each triple.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Namespace ListTab
Friend Class ListTripleBuilder
    Private _profile As ViewingProfile
    ''' <summary>
    ''' Every Include method appends here. Insertion order is column order, and only
    ''' PurgeTripleDoubles removes entries.
    ''' </summary>
    Private ReadOnly _triples As New List(Of MeasurementItemIdentifierTriple)

    ''' <summary>
    ''' Enumerated by IncludeTriplesFromSession in its own order. That order decides which
    ''' measurement contributes a shared triple first, and the sorting steps keep it as the
    ''' tie-breaker.
    ''' </summary>
    Private _measurementItems As IEnumerable(Of Measurement.SingleMeasurement)

    Public Sub New(profile As ViewingProfile, measurementItems As IEnumerable(Of Measurement.SingleMeasurement))
        _profile = profile
        _measurementItems = measurementItems
    End Sub

    ''' <summary>
    ''' Each fixed-column method appends one constant triple. The framework-standard items
    ''' (hierarchical index, virtual flag, measurement id) use the empty sensor and empty device.
    ''' The device items (start time, error message, user comment) name the AccuGold device and a
    ''' specific sensor.
    ''' </summary>
    Public Sub IncludeHierarchicalIndex()
        Dim triple As New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty)
        _triples.Add(triple)
    End Sub

    ''' <summary>
    ''' Returns the builder's own list, not a copy, so a reference taken earlier also reflects later
    ''' Include or Purge calls.
    ''' </summary>
    Public ReadOnly Property Triples As IEnumerable(Of MeasurementItemIdentifierTriple)
        Get
            Return _triples
        End Get
    End Property


    Public Sub IncludeStartTimeTriple()
        Dim triple As New MeasurementItemIdentifierTriple(Talbelia.Devices.ItemTypes.StartTime, Talbelia.Devices.Sensors.Digitizer,
                                                        Talbelia.Devices.DeviceTypes.AccuGoldDevice)
        _triples.Add(triple)
    End Sub

    Public Sub IncludeExtractedFlag()
        Dim triple As New MeasurementItemIdentifierTriple(StandardItemTypes.VirtualMeasurementFlag,
                                                          StandardSensorTypes.EmptySensor,
                                                          StandardDeviceTypes.Empty)
        _triples.Add(triple)
    End Sub

    Public Sub IncludeTriplesFromProfile()
        ' With no profile nothing is added. Otherwise only the profile's main-category triples are
        ' appended, in profile order.
        If _profile Is Nothing Then
            Return
        End If

        Dim profileTriples = From triple As MeasurementItemIdentifierTriple In _profile.Items
                             Where triple.ItemType.Category.Id = StandardItemTypeCategories.Main.Id

        _triples.AddRange(profileTriples)
    End Sub

    ''' <summary>
    ''' Order matters here: priority ordering runs before the sensor grouping. The grouping keeps
    ''' incoming order inside each sensor, so item priority survives as the secondary order within
    ''' each sensor group.
    ''' </summary>
    Public Sub IncludeTriplesFromSession()
        Dim sessionTriples = MergeSessionMeasurementTriplesIntoList()
        Dim prioritizedTriples = PrioritizeTriples(sessionTriples)
        Dim sortTriples = SortTriplesBySensor(prioritizedTriples)
        _triples.AddRange(sortTriples)
    End Sub

    ''' <summary>
    ''' Each measurement adds only those of its triples that were not already gathered from earlier
    ''' measurements. An empty measurement sequence yields an empty list.
    ''' </summary>
    Private Function MergeSessionMeasurementTriplesIntoList() As IEnumerable(Of MeasurementItemIdentifierTriple)
        Dim sessionTriples As New List(Of MeasurementItemIdentifierTriple)
        If _measurementItems.Count > 0 Then
            For Each currentMeasurement In _measurementItems
                Dim measurementTriples = GetMainTriplesFromMeasurement(currentMeasurement)
                Dim filteredTriples = GetDisjunctTriples(measurementTriples, sessionTriples)
                sessionTriples.AddRange(filteredTriples)
            Next
        End If
        Return sessionTriples
    End Function

    Private Function GetMainTriplesFromMeasurement(singleMeasurement As Measurement.SingleMeasurement) _
        As IEnumerable(Of MeasurementItemIdentifierTriple)

        Dim measurementTriples As New List(Of MeasurementItemIdentifierTriple)
        Dim measurementItems = singleMeasurement.MeasurementItemCollection.Items(StandardItemTypeCategories.Main)
        If measurementItems.Count > 0 Then
            For Each currentMeasurementItem In measurementItems
                Dim currentTriple = currentMeasurementItem.IdentifierTriple
                ' The items were already queried by the Main category, but this check still keeps
                ' only triples whose item-type category id equals Main's id. An item whose triple
                ' reports another category is skipped.
                If currentTriple.ItemType.Category.Id = StandardItemTypeCategories.Main.Id Then
                    measurementTriples.Add(currentTriple)
                End If
            Next
        End If
        Return measurementTriples
    End Function

    Private Function GetDisjunctTriples(measurementTriples As IEnumerable(Of MeasurementItemIdentifierTriple), filterTriples As IEnumerable(Of MeasurementItemIdentifierTriple)) As IEnumerable(Of MeasurementItemIdentifierTriple)
        Dim result As New List(Of MeasurementItemIdentifierTriple)
        For Each currentTriple In measurementTriples
            If Not ContainsTriple(filterTriples, currentTriple) Then
                result.Add(currentTriple)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Linear search using MeasurementItemIdentifierTriple's Equals, so a match follows that type's
    ''' notion of equality.
    ''' </summary>
    Private Function ContainsTriple(triples As IEnumerable(Of MeasurementItemIdentifierTriple), match As MeasurementItemIdentifierTriple) As Boolean
        For Each currentTriple In triples
            If currentTriple.Equals(match) Then
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Stable two-part reorder. For each item type in the priority list, in list order, every
    ''' triple with that item-type id goes to the front, keeping session order among them, and all
    ''' remaining triples follow in their original order. Example: session [Duration, TubeAnode,
    ''' other, Dose] becomes [Dose, Duration, TubeAnode, other], because the list has Dose before
    ''' Duration and Duration before TubeAnode.
    ''' </summary>
    Private Function PrioritizeTriples(sessionTriples As IEnumerable(Of MeasurementItemIdentifierTriple)) As IEnumerable(Of MeasurementItemIdentifierTriple)
        Dim result = New List(Of MeasurementItemIdentifierTriple)(sessionTriples)
        Dim prioritizedTriples As New List(Of MeasurementItemIdentifierTriple)
        Dim prioList As New List(Of ItemType)
        prioList.AddRange({Talbelia.Devices.ItemTypes.KiloVoltPeak,
                          Talbelia.Devices.ItemTypes.KVAverage,
                          Talbelia.Devices.ItemTypes.KVFftAveragekV,
                          Talbelia.Devices.ItemTypes.KVPPV,
                          Talbelia.Devices.ItemTypes.Dose,
                          Talbelia.Devices.ItemTypes.TotalDose,
                          Talbelia.Devices.ItemTypes.DosePerTotalDose,
                          Talbelia.Devices.ItemTypes.DoseRate,
                          Talbelia.Devices.ItemTypes.DoseRatioIonChamberDose,
                          Talbelia.Devices.ItemTypes.DoseRatioDiodeDose,
                          Talbelia.Devices.ItemTypes.DoseRatioKvDose,
                          Talbelia.Devices.ItemTypes.DosePermAs,
                          Talbelia.Devices.ItemTypes.DoseRatioAgmsByIC,
                          Talbelia.Devices.ItemTypes.DoseRatioAgmsByDD,
                          Talbelia.Devices.ItemTypes.DoseRatioICByAgms,
                          Talbelia.Devices.ItemTypes.DoseRatioICByDD,
                          Talbelia.Devices.ItemTypes.DoseRatioDDByAgms,
                          Talbelia.Devices.ItemTypes.DoseRatioDDByIC,
                          Talbelia.Devices.ItemTypes.Duration,
                          Talbelia.Devices.ItemTypes.Filtration,
                          Talbelia.Devices.ItemTypes.HVL,
                          Talbelia.Devices.ItemTypes.DosePerPulse,
                          Talbelia.Devices.ItemTypes.KVFftPulseRepitionFrequency,
                          Talbelia.Devices.ItemTypes.KVFftPeakRippleFrequency,
                          Talbelia.Devices.ItemTypes.KVFftZeroToPeakRipple,
                          Talbelia.Devices.ItemTypes.KVFftRMSkVNoise,
                          Talbelia.Devices.ItemTypes.CalibrationTitle,
                          Talbelia.Devices.ItemTypes.TubeAnode,
                          Talbelia.Devices.ItemTypes.TubeFilter})
        ' Matches are collected and removed only after the loops, because removing from result
        ' while For Each enumerates it would throw.
        Dim toRemoveList As New List(Of MeasurementItemIdentifierTriple)
        For Each currentItemType In prioList
            For Each triple In result
                If triple.ItemType.Id = currentItemType.Id Then
                    toRemoveList.Add(triple)
                    prioritizedTriples.Add(triple)
                End If
            Next
        Next
        For Each triple In toRemoveList
            result.Remove(triple)
        Next
        ' Unmatched triples are appended after all prioritized ones, so this step drops nothing.
        prioritizedTriples.AddRange(result)
        result = prioritizedTriples
        Return result
    End Function

    ''' <summary>
    ''' Groups triples by sensor id in the fixed order Multi, IonChamber, DoseDiode, mA, Digitizer,
    ''' Light, Aux, Null, keeping incoming order within each group. A triple whose sensor id matches
    ''' none of these eight is left out of the result. Example: [Dose/IonChamber,
    ''' KiloVoltPeak/Multi] becomes [KiloVoltPeak/Multi, Dose/IonChamber].
    ''' </summary>
    Private Function SortTriplesBySensor(sessionTriples As IEnumerable(Of MeasurementItemIdentifierTriple)) As IEnumerable(Of MeasurementItemIdentifierTriple)
        Dim result As New List(Of MeasurementItemIdentifierTriple)
        Dim sensorPriorList As New List(Of SensorType)
        sensorPriorList.AddRange({Talbelia.Devices.Sensors.Multi, Talbelia.Devices.Sensors.IonChamber, Talbelia.Devices.Sensors.DoseDiode, Talbelia.Devices.Sensors.mA, Talbelia.Devices.Sensors.Digitizer, Talbelia.Devices.Sensors.Light, Talbelia.Devices.Sensors.Aux, Talbelia.Devices.Sensors.Null})
        For Each currentSensor In sensorPriorList
            Dim currentSensorTriples = From triple In sessionTriples
                                       Where triple.SensorType.Id = currentSensor.Id
            result.AddRange(currentSensorTriples)
        Next
        Return result
    End Function


    ''' <summary>
    ''' Works in two phases: it records each value that occurs more than once, then deletes that
    ''' value's later copies. The list is not changed during the counting loops, because For Each
    ''' over a List that is being modified throws.
    ''' </summary>
    Public Sub PurgeTripleDoubles()
        Dim duplicateTriples As New List(Of MeasurementItemIdentifierTriple)
        For Each triple In _triples
            Dim cnt = 0
            For Each imperativeTriple In _triples
                If triple.Equals(imperativeTriple) Then
                    cnt += 1
                    ' The Contains check records each duplicated value only once. A value present
                    ' three times is therefore listed a single time and cleared in one pass below.
                    If cnt > 1 AndAlso Not duplicateTriples.Contains(triple) Then
                        duplicateTriples.Add(triple)
                    End If
                End If
            Next
        Next
        For Each triple In duplicateTriples
            ' Scanning backwards removes every later copy of each recorded value, so the earliest
            ' column position stays.
            Dim firstIndex = _triples.FindIndex(Function(t) t.Equals(triple))
            ' Walking down from the end means RemoveAt only shifts elements already visited, so no
            ' index in the range is skipped. Example: [A,B,A,A] with the first A at 0 removes
            ' index 3, then index 2, leaving [A,B].
            For i As Integer = _triples.Count - 1 To firstIndex + 1 Step -1
                If _triples(i).Equals(triple) Then
                    _triples.RemoveAt(i)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Append Comment Triple
    ''' </summary>
    Public Sub IncludeCommentTriple()
        Dim triple As New Types.MeasurementItemIdentifierTriple(Talbelia.Devices.ItemTypes.UserComment,
                                                                Talbelia.Devices.Sensors.Null,
                                                                Talbelia.Devices.DeviceTypes.AccuGoldDevice)
        _triples.Add(triple)
    End Sub

    Public Sub IncludeMeasurementID()
        Dim triple As New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementId, StandardSensorTypes.EmptySensor,
                                                          StandardDeviceTypes.Empty)
        _triples.Add(triple)
    End Sub

    ''' <summary>
    ''' Appended unconditionally. If an equal triple also came from the profile or the session,
    ''' PurgeTripleDoubles keeps whichever was added first.
    ''' </summary>
    Public Sub IncludeErrorMessage()
        Dim triple As New Types.MeasurementItemIdentifierTriple(Talbelia.Devices.ItemTypes.ErrorMessage,
                                                                Talbelia.Devices.Sensors.Digitizer,
                                                                Talbelia.Devices.DeviceTypes.AccuGoldDevice)
        _triples.Add(triple)
    End Sub

End Class
End Namespace
