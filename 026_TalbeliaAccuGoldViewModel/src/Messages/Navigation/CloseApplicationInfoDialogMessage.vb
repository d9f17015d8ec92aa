' Empty message; receivers react to its type alone, since it carries no data.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation


  Public Class CloseApplicationInfoDialogMessage
    Inherits MessageBase

  End Class
End Namespace
