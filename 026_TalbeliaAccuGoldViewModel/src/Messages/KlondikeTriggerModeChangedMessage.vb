' Carries a KlondikeTriggerMode value, passed unchanged to the GenericMessage base constructor.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Klondike

Namespace Messages

  Public Class KlondikeTriggerModeChangedMessage
    Inherits GenericMessage(Of KlondikeTriggerMode)

    Public Sub New(triggerModel As KlondikeTriggerMode)
      MyBase.New(triggerModel)
    End Sub

  End Class

End Namespace
