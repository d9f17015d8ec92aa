' Carries a display language string as Content, requesting a language change.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class ChangeDisplayLanguageMessage : Inherits GenericMessage(Of String)
    Public Sub New(content As String)
        MyBase.New(content)
    End Sub
End Class
End Namespace
