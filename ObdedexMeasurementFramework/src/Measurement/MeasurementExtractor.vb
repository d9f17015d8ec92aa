Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Measurement
    ''' <summary>
    ''' Cuts a virtual measurement out of a measurement: the part between two times. The new
    ''' measurement takes over the items the parametrization names unchanged, holds each wave cut
    ''' to the window and the window's duration, gets the results the parametrization's algorithms
    ''' compute from these, and is marked as virtual, with the window and a link to its source.
    ''' </summary>
    Public Class MeasurementExtractor

        Private ReadOnly _source As SingleMeasurement
        Private ReadOnly _parametrization As IParametrizeAVirtualMeasurement

        Public Sub New(source As SingleMeasurement, parametrization As IParametrizeAVirtualMeasurement)
            _source = source
            _parametrization = parametrization
        End Sub

        ''' <summary>
        ''' The virtual measurement of the window from startTime to endTime (seconds).
        ''' </summary>
        Public Function CreateFromRoi(startTime As Double, endTime As Double) As SingleMeasurement
            Dim result As New SingleMeasurement()
            Dim items = result.MeasurementItemCollection
            Dim sourceItems = _source.MeasurementItemCollection

            items.AddOrSetRange(sourceItems.Where(Function(i) _parametrization.ItemTypesToCopy.Contains(i.IdentifierTriple.ItemType)))
            items.AddOrSetRange(sourceItems.Select(Function(i) CutWave(i, startTime, endTime)).Where(Function(i) i IsNot Nothing))

            Dim durationTriple = If(sourceItems.Items(_parametrization.DurationItemType).FirstOrDefault()?.IdentifierTriple,
                                    New MeasurementItemIdentifierTriple(_parametrization.DurationItemType, SensorType.Empty(), DeviceTypeOf(_source)))
            items.AddOrSetRange({New MeasurementItem(New ValueOfDouble(endTime - startTime, SignificantDigits.Four, StandardUnits.Second), durationTriple)})

            items.AddOrSetRange(MeasurementItemFromAlgorithmFactory.CreateMeasurementItems(_parametrization.ParametrizedAlgorithms, items.Items()))

            MarkAsVirtual(result, _source, startTime, endTime)
            Return result
        End Function

        ''' <summary>
        ''' A wave item holding only the samples within the window; Nothing for other items and for
        ''' waves without a sample in it.
        ''' </summary>
        Private Shared Function CutWave(item As MeasurementItem, startTime As Double, endTime As Double) As MeasurementItem
            Dim wave = TryCast(item.Result, ValueOfWave)
            If wave Is Nothing OrElse wave.Data Is Nothing OrElse wave.Data.Wave Is Nothing Then Return Nothing
            Dim data = wave.Data
            ' The small tolerance keeps a sample that lies on a window edge (0.7 / 0.001 is 699.999...).
            Dim first = Math.Max(0, CInt(Math.Ceiling((startTime - data.StartTime) / data.SampleInterval - 0.000000001)))
            Dim last = Math.Min(data.Wave.Length - 1, CInt(Math.Floor((endTime - data.StartTime) / data.SampleInterval + 0.000000001)))
            If last < first Then Return Nothing
            Dim samples(last - first) As Single
            Array.Copy(data.Wave, first, samples, 0, samples.Length)
            Dim cut As New WaveData(samples, data.StartTime + first * data.SampleInterval, data.SampleInterval)
            Return New MeasurementItem(New ValueOfWave(cut, wave.SignificantDigits, wave.Unit), item.MeasurementDevice, item.IdentifierTriple)
        End Function

        Friend Shared Function DeviceTypeOf(measurement As SingleMeasurement) As DeviceType
            Return If(measurement.MeasurementItemCollection.FirstOrDefault(Function(i) Not i.IdentifierTriple.DeviceType.Equals(StandardDeviceTypes.Empty))?.IdentifierTriple.DeviceType,
                      StandardDeviceTypes.Empty)
        End Function

        ''' <summary>
        ''' Flags the measurement as virtual, records its window and links it to its source; its
        ''' state is finished and its health that of the source.
        ''' </summary>
        Friend Shared Sub MarkAsVirtual(measurement As SingleMeasurement, source As SingleMeasurement, startTime As Double, endTime As Double)
            Dim manipulator As New MeasurementManipulator(measurement)
            Dim empty = StandardSensorTypes.EmptySensor
            Dim device = StandardDeviceTypes.Empty
            manipulator.GetOrCreateItemWithValue(StandardItemTypes.VirtualMeasurementFlag, empty, device, New ValueOfBoolean(True))
            manipulator.GetOrCreateItemWithValue(StandardItemTypes.VirtualMeasurementExtractionStartTime, empty, device, New ValueOfDouble(startTime, SignificantDigits.Four, StandardUnits.Second))
            manipulator.GetOrCreateItemWithValue(StandardItemTypes.VirtualMeasurementExtractionEndTime, empty, device, New ValueOfDouble(endTime, SignificantDigits.Four, StandardUnits.Second))
            Dim sourceId = TryCast(source.MeasurementItemCollection.Items(StandardItemTypes.MeasurementId).FirstOrDefault()?.Result, ValueOfMeasurementId)
            If sourceId IsNot Nothing Then
                manipulator.GetOrCreateItemWithValue(StandardItemTypes.MeasurementLink, empty, device, New ValueOfMeasurementId(New MeasurementId(sourceId.Data.Id)))
            End If
            manipulator.SetHealth(source.MeasurementHealth)
            manipulator.SetState(MeasurementState.Finished)
        End Sub
    End Class

    ''' <summary>
    ''' Makes the virtual measurements of the regions of interest a profile set on a measurement:
    ''' one per region whose start and end are recorded. Each takes over the items the
    ''' parametrization names unchanged and the region's results under the standard item types
    ''' (e.g. DoseRoi2 as Dose), and is marked as virtual with the region and a link to its source.
    ''' </summary>
    Public Class ProfileWithRoiMeasurementExtractor

        Private ReadOnly _parametrization As IParametrizeAProfileWithRoiVirtualMeasurement

        Public Sub New(parametrization As IParametrizeAProfileWithRoiVirtualMeasurement)
            _parametrization = parametrization
        End Sub

        Public Function CreateRoiMeasurements(measurement As SingleMeasurement) As IEnumerable(Of SingleMeasurement)
            Dim results As New List(Of SingleMeasurement)
            If measurement Is Nothing Then Return results
            Dim p = _parametrization
            AddRoi(results, measurement, p.StartTimeRoi1ItemType, p.EndTimeRoi1ItemType, p.Roi1ItemTypesToMap)
            AddRoi(results, measurement, p.StartTimeRoi2ItemType, p.EndTimeRoi2ItemType, p.Roi2ItemTypesToMap)
            AddRoi(results, measurement, p.StartTimeRoi3ItemType, p.EndTimeRoi3ItemType, p.Roi3ItemTypesToMap)
            Return results
        End Function

        Private Sub AddRoi(results As List(Of SingleMeasurement), source As SingleMeasurement, startType As ItemType, endType As ItemType, itemTypesToMap As IEnumerable(Of (ItemType, ItemType)))
            Dim sourceItems = source.MeasurementItemCollection
            Dim startTime = TryCast(sourceItems.Items(startType).FirstOrDefault()?.Result, ValueOfDouble)
            Dim endTime = TryCast(sourceItems.Items(endType).FirstOrDefault()?.Result, ValueOfDouble)
            If startTime Is Nothing OrElse endTime Is Nothing Then Return

            Dim roi As New SingleMeasurement()
            Dim items = roi.MeasurementItemCollection
            items.AddOrSetRange(sourceItems.Where(Function(i) _parametrization.ItemTypesToCopy.Contains(i.IdentifierTriple.ItemType)))
            For Each pair In itemTypesToMap
                For Each item In sourceItems.Items(pair.Item1)
                    Dim triple As New MeasurementItemIdentifierTriple(pair.Item2, item.IdentifierTriple.SensorType, item.IdentifierTriple.DeviceType)
                    items.AddOrSetRange({New MeasurementItem(item.Result, item.MeasurementDevice, triple)})
                Next
            Next
            MeasurementExtractor.MarkAsVirtual(roi, source, startTime.Data, endTime.Data)
            results.Add(roi)
        End Sub
    End Class
End Namespace
