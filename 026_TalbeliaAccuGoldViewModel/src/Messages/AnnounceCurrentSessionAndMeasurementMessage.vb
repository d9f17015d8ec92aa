' Carries a callback as Content; a recipient that knows the current session and measurement
' invokes it with both, so the sender receives them.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session

Namespace Messages
Public Class AnnounceCurrentSessionAndMeasurementMessage : Inherits GenericMessage(Of Action(Of MeasurementSession, SingleMeasurement))
    Public Sub New(callback As Action(Of MeasurementSession, SingleMeasurement))
        MyBase.New(callback)
    End Sub
End Class
End Namespace
