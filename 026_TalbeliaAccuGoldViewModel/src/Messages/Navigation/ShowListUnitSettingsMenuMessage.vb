Imports GalaSoft.MvvmLight.Messaging


Namespace Messages.Navigation

  ''' <summary>
  ''' This message is intended to be handled in the root viewmodel to show the ListUnitSettingsMenu
  ''' and doing so it will control the UI.
  ''' </summary>
  Public Class ShowListUnitSettingsMenuMessage
    Inherits ShowUnitSettingsMenuMessage

  End Class


End Namespace
