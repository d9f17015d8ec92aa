' Settings menu for the USB device that holds no setting entries of its own: its toggle command,
' built in the constructor, only sends ShowDeviceSettingsMenuMessage so the handler of that
' message opens the device settings menu.
Imports Obdedex.LogWrapper
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

Namespace ViewModels.Device.Settings
Public Class KlondikeUsbSettingsViewModel

    Inherits SettingsMenuViewModelBase

    Private Shared ReadOnly _log As New Obdedex.LogWrapper.Logger(GetType(KlondikeUsbSettingsViewModel).FullName)

    Private ReadOnly _toggleVisibilityCommand As RelayCommand

    Public Overrides ReadOnly Property DeviceName As String
        Get
            Return My.Resources.DeviceSettingsResources.DeviceKlondikeUSBName
        End Get
    End Property

    ''' <summary>
    ''' Overrides the base command with its own instance, although both send the same message.
    ''' </summary>
    Public Overrides ReadOnly Property ToggleVisibilityCommand As RelayCommand
        Get
            Return _toggleVisibilityCommand
        End Get
    End Property

    Public Sub New(messenger As IMessenger)
        MyBase.New(messenger)

        _toggleVisibilityCommand = New RelayCommand(AddressOf OnShowDeviceSettingsMenu)
    End Sub

    Private Sub OnShowDeviceSettingsMenu()
        MessengerInstance.Send(Of ShowDeviceSettingsMenuMessage)(New ShowDeviceSettingsMenuMessage)
    End Sub

    ''' <summary>
    ''' No entries to refresh, so opening the menu needs no work.
    ''' </summary>
    Protected Overrides Sub OnMenuIsShown()
    End Sub


End Class
End Namespace
