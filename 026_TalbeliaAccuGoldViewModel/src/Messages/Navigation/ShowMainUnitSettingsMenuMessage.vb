Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

  ''' <summary>
  ''' This message is intended to be handled in the root viewmodel to show the MainUnitSettingsMenu
  ''' and doing so it will control the UI.
  ''' </summary>
  Public Class ShowMainUnitSettingsMenuMessage
    Inherits ShowUnitSettingsMenuMessage

  End Class

End Namespace
