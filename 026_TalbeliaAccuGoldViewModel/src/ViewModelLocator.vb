' Creates the Yukon device model and its helper view models for a chosen connection, then picks
' the device bar view model on the UI thread. It is called from HandleCommandLineArguments and
' OnSwitchConnectionTypeMessage right after SetDevice, whose cleanup disposes the previous Yukon
' model before this one replaces it.
Imports System.Collections.Generic
Imports System.Net
Imports Obdedex.LogWrapper
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.YukonAdapters
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Yukon.YukonClient.Common

Partial Public Class ViewModelLocator

    Private Sub InitializeUSBDevice()
        _log.Info("Enter")
        Throw New NotImplementedException("Legacy measurement stack ist not available any more : -( ...")
    End Sub

    Private Sub InitializeYukonDevice(connectionInterface As ConnectionInterfaceType, connectionStack As ConnectionMeasurementStack, endPoint As IPAddress, quickStartDecider As IAutoQuickStartDecider)
        _log.Info("Enter")
        ' Every interface, USB included, is set up as a TCP connection to the given endpoint, with
        ' the quick start decider and port scanner attached.
        Dim connectionSettings = YukonConnectionSettings.ForTcpConnection(connectionInterface, quickStartDecider, endPoint, _yukonPortScanner)

        _yukonDeviceModel = New YukonDeviceModel(connectionSettings, _settingsWrapper, MessengerInstance)
        _klondikeAudioPlayer = New ViewModels.Device.KlondikeMeasurementSoundPlayer(_audioPlayer)
        _klondikeWifi = New ViewModels.Device.KlondikeWifiViewModel(MessengerInstance)

        ' On the UI thread, the device bar is assigned through the property setter, which cleans
        ' up the previous bar and raises change notifications.
        GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                                               If connectionInterface = ConnectionInterfaceType.USB OrElse connectionInterface = ConnectionInterfaceType.Replay Then
                                                                                   ' Only USB or Replay in preset mode gets the USB
                                                                                   ' settings and optional settings sub view models;
                                                                                   ' every other combination uses the three-argument
                                                                                   ' constructor.
                                                                                   If connectionStack = ConnectionMeasurementStack.PresetMode Then
                                                                                       DeviceBarViewModel = New ViewModels.Device.KlondikeViewModel(MessengerInstance, _settingsWrapper,
                                                                                           New ViewModels.Device.Settings.KlondikeUsbSettingsViewModel(MessengerInstance), New ViewModels.Device.Settings.KlondikeOptionalSettingsViewModel(MessengerInstance, _fileSystem))


                                                                                   Else
                                                                                       DeviceBarViewModel = New ViewModels.Device.KlondikeViewModel(MessengerInstance, _settingsWrapper, _fileSystem)
                                                                                   End If
                                                                               Else
                                                                                   DeviceBarViewModel = New ViewModels.Device.KlondikeViewModel(MessengerInstance, _settingsWrapper, _fileSystem)
                                                                               End If
                                                                               GC.Collect()
                                                                           End Sub)

    End Sub
End Class
