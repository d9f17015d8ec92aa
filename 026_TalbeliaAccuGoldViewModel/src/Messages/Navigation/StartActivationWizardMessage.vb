' Payload-free MessageBase subclass; it conveys only its type.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class StartActivationWizardMessage
        Inherits MessageBase

    End Class
End Namespace
