' Carries full resolution wave download progress as a Double Content value.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class FullResolutionWaveDownloadProgressChangedMessage : Inherits GalaSoft.MvvmLight.Messaging.GenericMessage(Of Double)
    Public Sub New(progress As Double)
        MyBase.New(progress)
    End Sub
End Class
End Namespace
