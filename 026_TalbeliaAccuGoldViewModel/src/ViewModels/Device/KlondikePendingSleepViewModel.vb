' Shows the data of a pending device sleep and offers a command to cancel it. Two messenger
' subscriptions feed it. Sleep-time messages set PendingSleepTimeData, while state messages decide
' whether cancelling is enabled and clear that data once the state is no longer SleepPending.
' Running the command sends RequestCancelSleepingMessage, and Cleanup unregisters both handlers.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking

Namespace ViewModels.Device


    Public Class KlondikePendingSleepViewModel
        Inherits ViewModelBase

        Private _pendingSleepTimeData As YukonPendingSleepTimeData

        ''' <summary>
        ''' Gets the pending sleep time data.
        ''' </summary>
        Public Property PendingSleepTimeData As YukonPendingSleepTimeData
            Get
                Return _pendingSleepTimeData
            End Get
            Set(value As YukonPendingSleepTimeData)
                _pendingSleepTimeData = value
                ' The change is raised on every assignment, including Nothing, so the bound view
                ' also clears when the sleep ends.
                RaisePropertyChanged("PendingSleepTimeData")
            End Set
        End Property

        Private ReadOnly _cancelSleepingCommand As RelayCommand

        Public ReadOnly Property CancelSleepingCommand As RelayCommand
            Get
                Return _cancelSleepingCommand
            End Get
        End Property

        Public Sub New()
            ' The command asks CanCancelSleeping whether it is enabled. The two tracking strings
            ' are passed through as given.
            _cancelSleepingCommand = New TrackingRelayCommand(AddressOf OnCancelSleeping, AddressOf CanCancelSleeping, NameOf(DeviceBarViewModel), "CancelPendingSleep")

            MessengerInstance.Register(Of YukonPendingSleepTimeDataChangedMessage)(Me, AddressOf OnPendingSleepTimeDataChangedMessage)

            MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnKlondikeStateChangedMessage)
        End Sub

        ''' <summary>
        ''' Cancels a sleep request.
        ''' </summary>
        Private Sub OnCancelSleeping()
            ' Forward message to device layer.
            MessengerInstance.Send(New RequestCancelSleepingMessage())
        End Sub

        ''' <summary>
        ''' This stays False until the first state message arrives, so the command starts disabled.
        ''' </summary>
        Private _canCancelSleeping As Boolean

        ''' <summary>
        ''' Checks if the cancel sleeping command can be executed.
        ''' </summary>
        ''' <returns>True if cancel sleeping can be executed, false if not.</returns>
        Private Function CanCancelSleeping()
            Return _canCancelSleeping
        End Function

        Private Sub OnPendingSleepTimeDataChangedMessage(msg As YukonPendingSleepTimeDataChangedMessage)
            PendingSleepTimeData = msg.Content
        End Sub

        Private Sub OnKlondikeStateChangedMessage(msg As YukonStateChangedMessage)
            Dim state = KlondikeUiStateMapFactory.Default(msg.Content)


            ' Any nonzero CanCancelSleeping value in the mapped UI state enables the command.
            _canCancelSleeping = state.CanCancelSleeping <> 0

            ' This is raised after the flag is updated; without it, bound controls keep their old
            ' enabled state.
            Me.CancelSleepingCommand.RaiseCanExecuteChanged()

            ' Data from an earlier countdown is dropped as soon as the device is in any other
            ' state. Data that arrives while the device is in SleepPending is kept.
            If msg.Content <> YukonState.SleepPending Then
                PendingSleepTimeData = Nothing
            End If

        End Sub

        Public Overrides Sub Cleanup()
            MessengerInstance.Unregister(Of YukonPendingSleepTimeDataChangedMessage)(Me, AddressOf OnPendingSleepTimeDataChangedMessage)

            MessengerInstance.Unregister(Of YukonStateChangedMessage)(Me, AddressOf OnKlondikeStateChangedMessage)

            MyBase.Cleanup()
        End Sub
    End Class
End Namespace
