' Wraps one KlondikeState value; StateAdapter sends one for every reported state change.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Klondike

Namespace Messages

  Public Class KlondikeStateChangedMessage
    Inherits GenericMessage(Of KlondikeState)

    Public Sub New(state As KlondikeState)
      MyBase.New(state)
    End Sub

  End Class
End Namespace
