Imports Obdedex.MeasurementFramework.Types

Namespace Measurement
    ''' <summary>
    ''' Picks an item out of a measurement (or out of an item collection) by its item type.
    ''' </summary>
    Public NotInheritable Class MeasurementItemFilter
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The first item of this item type; Nothing when the value holds none or is neither a
        ''' SingleMeasurement nor a MeasurementItemCollection.
        ''' </summary>
        Public Shared Function Filter(value As Object, itemType As ItemType) As MeasurementItem
            Dim collection As MeasurementItemCollection = TryCast(value, MeasurementItemCollection)
            Dim measurement = TryCast(value, SingleMeasurement)
            If measurement IsNot Nothing Then
                collection = measurement.MeasurementItemCollection
            End If
            If collection Is Nothing Then Return Nothing
            Return collection.Items(itemType).FirstOrDefault()
        End Function
    End Class
End Namespace
