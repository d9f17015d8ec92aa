' GenericMessage whose Content is a ValueBase, passed straight to the base constructor without
' copying or validation.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Values

Namespace Messages.Measurement
    Public Class NotifyMeasurementModeChangedMessage
        Inherits GenericMessage(Of ValueBase)

        Public Sub New(value As ValueBase)
            MyBase.New(value)
        End Sub
    End Class
End Namespace
