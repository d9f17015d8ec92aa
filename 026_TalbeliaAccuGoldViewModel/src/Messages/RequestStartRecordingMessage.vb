' Empty MessageBase subclass; its type alone is the request.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

    Public Class RequestStartRecordingMessage
        Inherits MessageBase
    End Class
End Namespace
