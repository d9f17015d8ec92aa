' Announces that the selected measurement changed, carrying the newly selected SingleMeasurement
' as Content.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement

Namespace Messages
Public Class SelectedMeasurementChangedMessage : Inherits GenericMessage(Of SingleMeasurement)
    Public Sub New(currentMeasurement As SingleMeasurement)
        MyBase.New(currentMeasurement)
    End Sub
End Class
End Namespace
