Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

  ''' <summary>
  ''' Tells the UI to open the License Import View
  ''' </summary>
  Public Class ImportLicenseMessage : Inherits MessageBase
    'intentionally left empty
  End Class
End Namespace
