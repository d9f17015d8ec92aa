' MessageBase subclass with no members; it carries no data of its own.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class CloseReanalyzeWizardMessage
        Inherits MessageBase

    End Class
End Namespace
