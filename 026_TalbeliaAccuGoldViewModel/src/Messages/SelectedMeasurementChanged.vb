' A MessageBase subclass carrying one SingleMeasurement, set in the constructor and still writable
' afterwards through its public property.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement

Namespace Messages
    Public Class SelectedMeasurementChanged
        Inherits MessageBase

        Public Sub New(ByVal measurement As SingleMeasurement)
            Me.Measurement = measurement
        End Sub

        Public Property Measurement As SingleMeasurement
    End Class

End Namespace
