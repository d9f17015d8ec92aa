' Empty class that carries no data and does not derive from MessageBase.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

  Public Class ViewLanguageChangedMessage
  End Class

End Namespace
