' Empty MessageBase subclass; it carries only the inherited sender and target.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowUsageStatisticsDialogMessage
        Inherits MessageBase

    End Class

End Namespace
