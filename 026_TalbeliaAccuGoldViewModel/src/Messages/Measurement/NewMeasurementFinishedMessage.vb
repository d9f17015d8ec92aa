' GenericMessage carrying one SingleMeasurement as Content. It is set once through the constructor
' and read through the inherited Content property.
Imports Obdedex.MeasurementFramework.Measurement
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Measurement

    Public Class NewMeasurementFinishedMessage
        Inherits GenericMessage(Of SingleMeasurement)

        Public Sub New(measurement As SingleMeasurement)
            MyBase.New(measurement)
        End Sub
    End Class
End Namespace
