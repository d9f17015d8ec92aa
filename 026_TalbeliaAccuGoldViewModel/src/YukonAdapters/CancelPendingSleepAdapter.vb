Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters

    ''' <summary>
    ''' Relays RequestCancelSleepingMessage to the canceler. It registers with Messenger.Default
    ''' until disposed.
    ''' </summary>
    Public Class CancelPendingSleepAdapter
        Implements IDisposable
        ''' <summary>
        ''' The canceler is only called, never owned, so Dispose leaves it as it is.
        ''' </summary>
        Private ReadOnly _sleepPendingCanceler As ICanCancelPendingSleep
        Public Sub New(sleepPendingCanceler As ICanCancelPendingSleep)
            _sleepPendingCanceler = sleepPendingCanceler
            ' Until Dispose, every RequestCancelSleepingMessage sent on the default messenger
            ' leads to one CancelPendingSleep call.
            Messenger.Default.Register(Of RequestCancelSleepingMessage)(Me, New Action(Of RequestCancelSleepingMessage)(AddressOf OnRequestCancelSleepPending))
        End Sub

        Private Sub OnRequestCancelSleepPending(obj As RequestCancelSleepingMessage)
            ' The message's contents are ignored.
            _sleepPendingCanceler.CancelPendingSleep()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Only this message type and handler are removed, and no disposed flag is kept, so
            ' calling Dispose again just repeats the unregister.
            Messenger.Default.Unregister(Of RequestCancelSleepingMessage)(Me, AddressOf OnRequestCancelSleepPending)
        End Sub

    End Class
End Namespace
