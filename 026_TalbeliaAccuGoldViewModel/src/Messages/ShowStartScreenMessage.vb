Imports GalaSoft.MvvmLight.Messaging


Namespace Messages

  ''' <summary>
  ''' Show the Start/Connection Screen
  ''' <see cref="ViewModels.ConnectionVM">ConnectionVM</see>
  ''' </summary>
  Public Class ShowStartScreenMessage : Inherits MessageBase
    'intentionally left empty
  End Class
End Namespace
