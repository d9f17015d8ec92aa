' Carries two Double times as Tuple Content; both constructor overloads produce the same Content
' shape.
Imports GalaSoft.MvvmLight.Messaging


Namespace Messages.Measurement

    Public Class ExtractMeasurementByStartAndEndTimeMessage
        Inherits GenericMessage(Of Tuple(Of Double, Double))

        ''' <summary>
        ''' Item1 gets startTime and Item2 gets endTime; nothing checks that the start comes before
        ''' the end.
        ''' </summary>
        Public Sub New(startTime As Double, endTime As Double)
            MyBase.New(New Tuple(Of Double, Double)(startTime, endTime))
        End Sub

        Public Sub New(times As Tuple(Of Double, Double))
            MyBase.New(times)
        End Sub
    End Class
End Namespace
