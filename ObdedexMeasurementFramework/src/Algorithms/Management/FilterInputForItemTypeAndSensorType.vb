Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types

Namespace Algorithms.Management

    ''' <summary>
    ''' The items of one item type from one sensor.
    ''' </summary>
    Public Class FilterInputForItemTypeAndSensorType
        Implements IFilterInput

        ''' <summary>
        ''' The item type and sensor type an item's IdentifierTriple must both match. Each is
        ''' compared with Equals.
        ''' </summary>
        Private ReadOnly _itemType As ItemType
        Private ReadOnly _sensorType As SensorType

        Public Sub New(itemType As ItemType, sensorType As SensorType)
            _itemType = itemType
            _sensorType = sensorType
        End Sub

        Public Function Filter(items As IEnumerable(Of MeasurementItem)) As IEnumerable(Of MeasurementItem) Implements IFilterInput.Filter
            ' Items keep their input order. ToList builds the result list at once, so later
            ' changes to the source collection do not show up in it.
            Return items.Where(Function(i) i.IdentifierTriple.ItemType.Equals(_itemType) AndAlso i.IdentifierTriple.SensorType.Equals(_sensorType)).ToList()
        End Function

    End Class

End Namespace
