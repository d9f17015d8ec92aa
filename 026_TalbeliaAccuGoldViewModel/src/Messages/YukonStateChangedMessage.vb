' Announces a new YukonState, passed to recipients as the message Content.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon

Namespace Messages
Public Class YukonStateChangedMessage : Inherits GenericMessage(Of YukonState)
    Public Sub New(state As YukonState)
        MyBase.New(state)
    End Sub
End Class
End Namespace
