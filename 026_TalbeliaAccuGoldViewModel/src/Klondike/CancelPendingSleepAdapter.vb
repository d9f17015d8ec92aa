Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace Klondike

    ''' <summary>
    ''' Connects the default messenger to the injected canceler, so code that sends
    ''' RequestCancelSleepingMessage needs no reference to it.
    ''' </summary>
    Public Class CancelPendingSleepAdapter

        Private ReadOnly _sleepPendingCanceler As ICanCancelPendingSleep

        ''' <summary>
        ''' Registration happens in the constructor, so only messages sent after construction reach
        ''' the canceler.
        ''' </summary>
        Public Sub New(sleepPendingCanceler As ICanCancelPendingSleep)
            Me._sleepPendingCanceler = sleepPendingCanceler

            ' Each RequestCancelSleepingMessage sent through the default messenger results in
            ' exactly one CancelSleepPending call.
            Messenger.Default.Register(Of RequestCancelSleepingMessage)(Me, AddressOf OnRequestCancelSleepPending)
        End Sub

        ''' <summary>
        ''' The message's contents are ignored; receiving it is the whole signal.
        ''' </summary>
        Private Sub OnRequestCancelSleepPending(obj As RequestCancelSleepingMessage)
            _sleepPendingCanceler.CancelSleepPending()
        End Sub
    End Class
End Namespace
