Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms.Management

    ''' <summary>
    ''' The items of one item type from the sensor that an item of the trigger item type names (e.g.
    ''' the dose rate wave of the trigger sensor).
    ''' </summary>
    Public Class FilterInputForItemTypeAndTriggerItemType
        Implements IFilterInput

        Private ReadOnly _triggerItemType As ItemType
        Private ReadOnly _itemType As ItemType

        Public Sub New(triggerItemType As ItemType, itemType As ItemType)
            _triggerItemType = triggerItemType
            _itemType = itemType
        End Sub

        Public Function Filter(items As IEnumerable(Of MeasurementItem)) As IEnumerable(Of MeasurementItem) Implements IFilterInput.Filter
            Dim trigger = items.Where(Function(i) i.IdentifierTriple.ItemType.Equals(_triggerItemType)) _
                               .Select(Function(i) TryCast(i.Result, ValueOfSensorType)) _
                               .FirstOrDefault(Function(v) v IsNot Nothing)
            If trigger Is Nothing OrElse trigger.Data Is Nothing Then Return New List(Of MeasurementItem)
            Dim triggerSensor As SensorType = trigger.Data
            Return items.Where(Function(i) i.IdentifierTriple.ItemType.Equals(_itemType) AndAlso i.IdentifierTriple.SensorType.Equals(triggerSensor)).ToList()
        End Function

    End Class

End Namespace
