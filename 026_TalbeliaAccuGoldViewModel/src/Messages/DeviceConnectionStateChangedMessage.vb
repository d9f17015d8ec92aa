' Carries the new ConnectionStatus as Content when the device connection state changes.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device

Namespace Messages
Public Class DeviceConnectionStateChangedMessage : Inherits GenericMessage(Of ConnectionStatus)

    Public Sub New(status As ConnectionStatus)
        MyBase.New(status)
    End Sub
End Class
End Namespace
