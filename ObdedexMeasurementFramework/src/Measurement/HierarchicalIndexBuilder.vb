Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Measurement
    ''' <summary>
    ''' Numbers the measurements of a session for display: measurements of their own are 1, 2, 3
    ''' ... in order; a measurement linked to another (MeasurementLink holds the other's id) gets
    ''' its parent's number and its own place among the parent's children, e.g. 2.1, 2.2.
    ''' </summary>
    Public NotInheritable Class HierarchicalIndexBuilder
        ''' <summary>
        ''' Only the shared method is used; no instance is made.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Results are written into the measurements as items, not returned; input order decides
        ''' the numbers.
        ''' </summary>
        Public Shared Sub BuildHierarchicalIndices(measurements As IEnumerable(Of SingleMeasurement))
            Dim list = measurements.ToList()
            ' Ids are compared through the data objects' own equality, so a link matches a parent
            ' only when its data equals the parent's id data.
            Dim indexById As New Dictionary(Of Object, String)
            Dim childCount As New Dictionary(Of Object, Integer)
            Dim topLevel = 0

            ' Parents first, so children find their parent's number whatever their position.
            For Each m As SingleMeasurement In list.Where(Function(x) GetLink(x) Is Nothing)
                ' Top-level numbers count the unlinked measurements in input order.
                topLevel += 1
                SetIndex(m, topLevel.ToString(Globalization.CultureInfo.InvariantCulture))
                Dim id = GetId(m)
                ' An unlinked measurement without an id still gets its number but cannot be found
                ' as a parent.
                If id IsNot Nothing Then indexById(id) = topLevel.ToString(Globalization.CultureInfo.InvariantCulture)
            Next
            For Each m As SingleMeasurement In list.Where(Function(x) GetLink(x) IsNot Nothing)
                Dim parentId = GetLink(m)
                Dim parentIndex As String = Nothing
                ' A parent that is not among these measurements, or that is itself linked
                ' (children are never added to indexById), leaves the measurement numbered after
                ' the parents: with three parents it gets 4.
                If Not indexById.TryGetValue(parentId, parentIndex) Then
                    topLevel += 1
                    SetIndex(m, topLevel.ToString(Globalization.CultureInfo.InvariantCulture))
                    Continue For
                End If
                ' Children of one parent count up in input order, so the second child of parent 2
                ' gets "2.2".
                Dim count = 0
                childCount.TryGetValue(parentId, count)
                count += 1
                childCount(parentId) = count
                SetIndex(m, parentIndex & "." & count.ToString(Globalization.CultureInfo.InvariantCulture))
            Next
        End Sub

        Private Shared Function GetId(measurement As SingleMeasurement) As Object
            Return GetData(measurement, StandardItemTypes.MeasurementId)
        End Function

        Private Shared Function GetLink(measurement As SingleMeasurement) As Object
            Return GetData(measurement, StandardItemTypes.MeasurementLink)
        End Function

        Private Shared Function GetData(measurement As SingleMeasurement, itemType As ItemType) As Object
            ' Only the first item of the type is read; a result that is not a ValueOfMeasurementId
            ' counts as no id or link.
            Dim item = measurement.MeasurementItemCollection.Items(itemType).FirstOrDefault()
            Dim value = TryCast(item?.Result, ValueOfMeasurementId)
            Return value?.Data
        End Function

        Private Shared Sub SetIndex(measurement As SingleMeasurement, index As String)
            Dim manipulator As New MeasurementManipulator(measurement)
            manipulator.GetOrCreateItemWithValue(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty, New ValueOfString(index))
        End Sub
    End Class
End Namespace
