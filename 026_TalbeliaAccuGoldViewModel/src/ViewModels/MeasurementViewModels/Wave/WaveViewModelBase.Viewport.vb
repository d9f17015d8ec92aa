Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.MeasurementViewModels.Wave
    Partial Public Class WaveViewModelBase

        ''' <summary>
        ''' The main signal lies between the end of the pre-main-signal interval and the start of the
        ''' post-main-signal interval. Like the full viewport it is padded by 10% of its length on
        ''' both sides. Without both intervals the full viewport is used.
        ''' </summary>
        Private Function CalculatePartialWaveViewport() As Range(Of Double)
            Dim preInterval = TryCast(_measurement?.MeasurementItemCollection?.Items(ItemTypes.PreMainSignalInterval)?.FirstOrDefault()?.Result, ValueOfTimeInterval)
            Dim postInterval = TryCast(_measurement?.MeasurementItemCollection?.Items(ItemTypes.PostMainSignalInterval)?.FirstOrDefault()?.Result, ValueOfTimeInterval)
            If preInterval Is Nothing OrElse postInterval Is Nothing Then Return CalculateFullWaveViewport()

            Dim min As Double = preInterval.Data.EndTime
            Dim max As Double = postInterval.Data.StartTime
            Dim margin As Double = 0.1 * (max - min)

            Return New Range(Of Double)(min - margin, max + margin)
        End Function
    End Class

    ''' <summary>
    ''' A closed range from Min to Max.
    ''' </summary>
    Public Class Range(Of T)
        Public Sub New(min As T, max As T)
            Me.Min = min
            Me.Max = max
        End Sub

        Public ReadOnly Property Min As T
        Public ReadOnly Property Max As T
    End Class
End Namespace
