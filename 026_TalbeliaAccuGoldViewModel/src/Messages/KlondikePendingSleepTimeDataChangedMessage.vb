Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Klondike

Namespace Messages

  ''' <summary>
  ''' This message is the carrier of a <see cref="Talbelia.AccuGold.ViewModel.Klondike.KlondikePendingSleepTimeData">KlondikePendingSleepTimeData</see> dto.
  ''' </summary>
  Public Class KlondikePendingSleepTimeDataChangedMessage
    Inherits GenericMessage(Of KlondikePendingSleepTimeData)

    ''' <summary>
    ''' Receivers read the pending sleep time data through the message Content.
    ''' </summary>
    Public Sub New(data As KlondikePendingSleepTimeData)
      MyBase.New(data)
    End Sub

  End Class

End Namespace
