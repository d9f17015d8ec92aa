Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Klondike

Namespace Messages

  ''' <summary>
  ''' This message is the carrier of a <see cref="Klondike.KlondikeBatteryData">KlondikeBatteryData</see> dto.
  ''' </summary>
  Public Class KlondikeBatteryDataChangedMessage
    Inherits GenericMessage(Of KlondikeBatteryData)

    ''' <summary>
    ''' Receivers read the battery data through the message Content.
    ''' </summary>
    Public Sub New(data As KlondikeBatteryData)
      MyBase.New(data)
    End Sub

  End Class

End Namespace
