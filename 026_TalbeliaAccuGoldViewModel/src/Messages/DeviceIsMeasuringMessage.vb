' Carries as Content whether the device is currently measuring, True or False.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class DeviceIsMeasuringMessage : Inherits GenericMessage(Of Boolean)
    Public Sub New(isMeasuring As Boolean)
        MyBase.New(isMeasuring)
    End Sub
End Class
End Namespace
