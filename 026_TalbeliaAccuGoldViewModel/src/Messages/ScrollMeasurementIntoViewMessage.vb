' Asks that the SingleMeasurement passed as Content be scrolled into view in the list.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement

Namespace Messages
Public Class ScrollMeasurementIntoViewMessage : Inherits GenericMessage(Of SingleMeasurement)
    Public Sub New(content As SingleMeasurement)
        MyBase.New(content)
    End Sub
End Class
End Namespace
