' Empty MessageBase subclass whose base is named by its full namespace, with no payload.
Namespace Messages.Navigation

    Public Class CloseMeasuringSettingsDialogMessage
        Inherits GalaSoft.MvvmLight.Messaging.MessageBase

    End Class
End Namespace
