' Empty MessageBase subclass whose base is named by its full namespace, with no payload.
Namespace Messages

    Public Class RequestGetSettingsMessage
        Inherits GalaSoft.MvvmLight.Messaging.MessageBase

    End Class

End Namespace
