' Empty MessageBase subclass; its type alone requests a refresh of the matrix.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class RequestMatrixRefreshMessage : Inherits MessageBase
End Class
End Namespace
