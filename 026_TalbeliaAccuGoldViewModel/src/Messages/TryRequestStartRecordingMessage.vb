' Empty MessageBase subclass; its type is the only signal.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

    Public Class TryRequestStartRecordingMessage
        Inherits MessageBase

    End Class
End Namespace
