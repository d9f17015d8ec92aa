' Messenger message whose string content goes unchanged to the GenericMessage base.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

  Public Class ChangeViewLanguageMessage
    Inherits GenericMessage(Of String)

    Public Sub New(content As String)
      MyBase.New(content)
    End Sub

  End Class


End Namespace
