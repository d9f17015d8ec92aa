Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types

Namespace Algorithms.Management

    ''' <summary>
    ''' The items of the given item types, in the order the item types are given.
    ''' </summary>
    Public Class FilterInputIncludeItemTypes
        Implements IFilterInput

        Private ReadOnly _itemTypes As ItemType()

        Public Sub New(ParamArray itemTypes As ItemType())
            _itemTypes = itemTypes
        End Sub

        Public Function Filter(items As IEnumerable(Of MeasurementItem)) As IEnumerable(Of MeasurementItem) Implements IFilterInput.Filter
            Return _itemTypes.SelectMany(Function(t) items.Where(Function(i) i.IdentifierTriple.ItemType.Equals(t))).ToList()
        End Function

    End Class

End Namespace
