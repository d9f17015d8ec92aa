' MessageBase subclass without payload; receivers tell it apart by type alone.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowActivationWizardMessage
        Inherits MessageBase

    End Class
End Namespace
