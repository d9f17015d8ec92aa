' Design-time bar model that builds the USB bar over a new device and sound player, then presets
' offline device and connection states and a ten-second stabilization countdown.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers.Audio
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.Devices

Namespace DesignTime
Public Class DeviceBarViewModel
    Inherits DeviceBarUsbViewModel

    Public Sub New(messenger As IMessenger)
        MyBase.New(New AccuGoldDevice(), New MeasurementSoundPlayer(), messenger)
        DeviceState = DeviceStatus.Offline
        ConnectionState = ConnectionStatus.Offline
        StabilizationCountdownSeconds = 10
    End Sub
End Class
End Namespace
