Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

  ''' <summary>
  ''' Tells the UI which licenses are available.
  ''' </summary>
  Public Class ShowLicensesMessage : Inherits MessageBase
    'intentionally left empty
  End Class
End Namespace
