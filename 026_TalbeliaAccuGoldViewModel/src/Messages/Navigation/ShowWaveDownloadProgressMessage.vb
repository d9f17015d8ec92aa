' Member-less MessageBase subclass; its type is the whole signal.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowWaveDownloadProgressMessage
        Inherits MessageBase

    End Class
End Namespace
