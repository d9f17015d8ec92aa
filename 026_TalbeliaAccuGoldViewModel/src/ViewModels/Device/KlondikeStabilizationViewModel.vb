' Shows the remaining stabilization seconds and offers a command to skip stabilization. The
' messenger is passed in through the constructor and used for all registrations and sends. State
' messages are mapped to a UI state whose CanSkipStabilization value alone decides whether the
' command is enabled. Countdown messages write the remaining seconds. Running the command sends
' RequestSkipStabilizationMessage, and Cleanup unregisters both handlers.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking

Namespace ViewModels.Device


    Public Class KlondikeStabilizationViewModel
        Inherits ViewModelBase

        Private _stabilizationCountdownSeconds As Integer

        Public Property StabilizationCountdownSeconds As Integer
            Get
                Return _stabilizationCountdownSeconds
            End Get
            Protected Set(value As Integer)
                ' The setter is protected, so only this class and derived classes update the
                ' value. Each assignment raises a change, even when the value is the same.
                _stabilizationCountdownSeconds = value
                RaisePropertyChanged("StabilizationCountdownSeconds")
            End Set
        End Property

        Private ReadOnly _skipStabilizationCommand As RelayCommand

        ''' <summary>
        ''' This holds the enum's default value until the first state message replaces it.
        ''' </summary>
        Private _skipStabilizationState As StabilizationSkippingState

        Public ReadOnly Property SkipStabilizationCommand As RelayCommand
            Get
                Return _skipStabilizationCommand
            End Get
        End Property

        Public Sub New(messenger As IMessenger)
            ' The injected messenger goes to the base class, so MessengerInstance below refers to
            ' it.
            MyBase.New(messenger)
            Me._skipStabilizationCommand = New TrackingRelayCommand(AddressOf OnSkipStabilizationCommand, AddressOf CanExecuteSkipStabilizationCommand, NameOf(DeviceBarViewModel), "SkipStabilizing")
            MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnYukonStateChangedMessage)
            MessengerInstance.Register(Of YukonZeroStabilizingCountdownDurationDataChangedMessage)(Me, AddressOf OnYUkonZeroStabilizingCountdownDurationDataChangedMessage)
        End Sub


        Private Sub OnSkipStabilizationCommand()
            MessengerInstance.Send(New RequestSkipStabilizationMessage())
        End Sub

        Private Function CanExecuteSkipStabilizationCommand() As Boolean
            ' Only the CanSkip value enables the command; every other state value disables it.
            Return _skipStabilizationState = StabilizationSkippingState.CanSkip
        End Function

        Private Sub OnYukonStateChangedMessage(msg As YukonStateChangedMessage)
            Dim state = KlondikeUiStateMapFactory.Default(msg.Content)
            _skipStabilizationState = state.CanSkipStabilization
            ' This is raised after the stored state is updated, so bound controls requery the new
            ' value.
            SkipStabilizationCommand.RaiseCanExecuteChanged()
        End Sub

        Private Sub OnYUkonZeroStabilizingCountdownDurationDataChangedMessage(msg As YukonZeroStabilizingCountdownDurationDataChangedMessage)
            ' The countdown is not reset on state changes, so it keeps the last received value
            ' until another countdown message arrives.
            StabilizationCountdownSeconds = msg.Content.RemainingStabilizingSeconds
        End Sub


        Public Overrides Sub Cleanup()
            MessengerInstance.Unregister(Of YukonStateChangedMessage)(Me, AddressOf OnYukonStateChangedMessage)
            MessengerInstance.Unregister(Of YukonZeroStabilizingCountdownDurationDataChangedMessage)(Me, AddressOf OnYUkonZeroStabilizingCountdownDurationDataChangedMessage)
            MyBase.Cleanup()
        End Sub
    End Class
End Namespace
