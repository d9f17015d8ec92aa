' Asks for the current session id; a recipient invokes the Content callback with that Guid.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class QueryCurrentSessionIdMessage : Inherits GenericMessage(Of Action(Of Guid))
    Public Sub New(ByVal callback As Action(Of Guid))
        MyBase.New(callback)
    End Sub
End Class
End Namespace
