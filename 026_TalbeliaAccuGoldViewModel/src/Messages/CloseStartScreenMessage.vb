Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

  ''' <summary>
  ''' Close the previously opened Start/Connection screen by messaging
  ''' <see cref="ViewModels.ConnectionVM">ConnectionVM</see>
  ''' </summary>
  Public Class CloseStartScreenMessage : Inherits MessageBase
    'intentionally left empty
  End Class
End Namespace
