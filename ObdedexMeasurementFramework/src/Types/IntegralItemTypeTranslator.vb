Imports Obdedex.MeasurementFramework.Units

Namespace Types

    ''' <summary>
    ''' For each wave item type, the item type its time integral is stored as and the unit of the
    ''' integral (a dose-rate wave integrates to a dose in gray).
    ''' </summary>
    Public Class IntegralItemTypeTranslator

        Private ReadOnly _translations As New Dictionary(Of ItemType, Tuple(Of ItemType, AtomUnit))

        ''' <summary>
        ''' Sets the integral item type and unit of a wave item type, replacing an earlier one.
        ''' </summary>
        Public Sub Add(waveType As ItemType, integralType As ItemType, integralUnit As AtomUnit)
            _translations(waveType) = Tuple.Create(integralType, integralUnit)
        End Sub

    End Class

End Namespace
