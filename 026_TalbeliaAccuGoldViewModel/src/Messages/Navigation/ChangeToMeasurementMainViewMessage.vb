' Plain class with no members and no MessageBase ancestry; it carries no payload.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ChangeToMeasurementMainViewMessage

    End Class
End Namespace
