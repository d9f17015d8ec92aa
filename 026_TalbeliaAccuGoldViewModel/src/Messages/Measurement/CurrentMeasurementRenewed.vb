' GenericMessage whose Content is one SingleMeasurement; the base type is named by its full
' namespace instead of through an Imports.
Imports Obdedex.MeasurementFramework.Measurement


Namespace Messages.Measurement

    Public Class CurrentMeasurementRenewed
        Inherits GalaSoft.MvvmLight.Messaging.GenericMessage(Of SingleMeasurement)
        Public Sub New(renewedMeasurement As SingleMeasurement)
            MyBase.New(renewedMeasurement)
        End Sub

    End Class
End Namespace
