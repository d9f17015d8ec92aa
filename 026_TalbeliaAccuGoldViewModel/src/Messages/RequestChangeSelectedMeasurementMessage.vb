' Requests a change of the selected measurement, passing the SingleMeasurement to select as
' Content.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement

Namespace Messages
Public Class RequestChangeSelectedMeasurementMessage : Inherits GenericMessage(Of SingleMeasurement)
    Public Sub New(currentMeasurement As SingleMeasurement)
        MyBase.New(currentMeasurement)
    End Sub
End Class
End Namespace
