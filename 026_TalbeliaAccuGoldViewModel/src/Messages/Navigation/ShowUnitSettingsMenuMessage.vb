' Abstract common base of the list and main unit-settings menu messages, adding no members.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

  Public MustInherit Class ShowUnitSettingsMenuMessage
    Inherits MessageBase

  End Class

End Namespace
