' MessageBase subclass with no members; it conveys only its type.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

    Public Class TryRequestStopRecordingMessage
        Inherits MessageBase

    End Class
End Namespace
