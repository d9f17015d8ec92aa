' Carries the converted setting list; listeners receive the same list reference that was passed
' in.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Klondike
Imports System.Collections.Generic

Namespace Messages

  Public Class KlondikeSettingsChangedMessage
    Inherits GenericMessage(Of List(Of KlondikeSetting))

    Public Sub New(value As List(Of KlondikeSetting))
      MyBase.New(value)
    End Sub

  End Class
End Namespace
