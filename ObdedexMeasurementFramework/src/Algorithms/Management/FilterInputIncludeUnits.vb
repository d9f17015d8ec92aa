Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms.Management

    ''' <summary>
    ''' The items whose value is in one of the given units.
    ''' </summary>
    Public Class FilterInputIncludeUnits
        Implements IFilterInput

        ''' <summary>
        ''' The units an item's result may carry. When no units are passed, this array is empty
        ''' rather than Nothing.
        ''' </summary>
        Private ReadOnly _units As AtomUnit()

        Public Sub New(ParamArray units As AtomUnit())
            _units = units
        End Sub

        Public Function Filter(items As IEnumerable(Of MeasurementItem)) As IEnumerable(Of MeasurementItem) Implements IFilterInput.Filter
            ' ToList runs the test once per item and returns the matches in input order.
            Return items.Where(Function(i)
                                   Dim withUnit = TryCast(i.Result, IHaveAUnit)
                                   ' Drops items whose result is Nothing or has no unit. Contains
                                   ' uses Equals, so with no units given, every item is dropped.
                                   Return withUnit IsNot Nothing AndAlso _units.Contains(withUnit.Unit)
                               End Function).ToList()
        End Function

    End Class

End Namespace
