' Carries device information; SettingsAdapter sends one on every settings-change event.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Klondike

Namespace Messages

  Public Class KlondikeDeviceInfoChangedMessage
    Inherits GenericMessage(Of KlondikeDeviceInfos)

    Public Sub New(info As KlondikeDeviceInfos)
      MyBase.New(info)
    End Sub

  End Class

End Namespace
