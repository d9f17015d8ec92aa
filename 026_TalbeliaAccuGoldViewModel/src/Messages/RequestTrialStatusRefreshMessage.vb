' Empty MessageBase subclass; its type alone requests a refresh of the trial status.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class RequestTrialStatusRefreshMessage : Inherits MessageBase

End Class
End Namespace
