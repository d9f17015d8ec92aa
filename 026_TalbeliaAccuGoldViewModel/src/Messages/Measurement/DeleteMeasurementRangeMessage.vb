' GenericMessage whose Content is an IEnumerable of SingleMeasurement, stored as given. If it is a
' deferred query, it runs only when a receiver enumerates it.
Imports Obdedex.MeasurementFramework.Measurement
Imports GalaSoft.MvvmLight.Messaging


Namespace Messages.Measurement

    Public Class DeleteMeasurementRangeMessage
        Inherits GenericMessage(Of IEnumerable(Of SingleMeasurement))

        Public Sub New(content As IEnumerable(Of SingleMeasurement))
            MyBase.New(content)
        End Sub

    End Class
End Namespace
