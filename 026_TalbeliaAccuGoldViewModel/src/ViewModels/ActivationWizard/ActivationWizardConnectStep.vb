' Reads a serial through the injected serial reader and hands it to the activation model, keeping
' one Proceed button in step with the read's progress. The view binds to ProceedCommand. It starts
' as the connect command, becomes the retry command after a failed read and the next command after
' a successful one. OnConnect switches to the reading state and starts the reader's async read.
' The reader's StateChanged event later reports failure or success through
' OnSerialReaderStateChanged. Every visible state change is applied on the UI thread, and all
' three commands stay disabled while a read is running.
Imports System.Windows.Input
Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight.Threading
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Helpers.Wizard

Namespace ViewModels.ActivationWizard

    Public Class ActivationWizardConnectStep
        Inherits WizardStepViewModelBase

        Private ReadOnly _activationModel As IActivateAccuGold
        Private ReadOnly _serialReader As IReadTheSerialFromAGDM
        Private _connectCommand As UICommand
        Private _retryCommand As UICommand
        Private _nextCommand As UICommand
        ''' <summary>
        ''' The view binds only to this command, so assigning connect, retry or next here changes
        ''' what the single Proceed button does.
        ''' </summary>
        Private _proceedCommand As UICommand
        Private _connectionState As String
        ''' <summary>
        ''' Besides driving the UI, this flag is the CanExecute result for all three commands
        ''' through OnCanProceed.
        ''' </summary>
        Private _connectingInProcess As Boolean
        Private _readingSerialFailed As Boolean
        Private _readingSerialSucceeded As Boolean
        Private Shared ReadOnly Log As New Logger


        Public Overrides ReadOnly Property IsCancellable As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property StepTitle As String
            Get
                Return My.Resources.ViewModelResources.ActivationWizardDialog_TabTitleConnectStep
            End Get
        End Property

        Public Property ConnectionState As String
            Get
                Return _connectionState
            End Get
            Set(value As String)
                _connectionState = value
                RaisePropertyChanged("ConnectionState")
            End Set
        End Property

        Public Property ConnectingInProcess As Boolean
            Get
                Return _connectingInProcess
            End Get
            Set(value As Boolean)
                _connectingInProcess = value
                RaisePropertyChanged("ConnectingInProcess")
            End Set
        End Property

        Public Property ReadingSerialFailed As Boolean
            Get
                Return _readingSerialFailed
            End Get
            Set(value As Boolean)
                _readingSerialFailed = value
                RaisePropertyChanged("ReadingSerialFailed")
            End Set
        End Property

        Public Property ReadingSerialSucceeded As Boolean
            Get
                Return _readingSerialSucceeded
            End Get
            Set(value As Boolean)
                _readingSerialSucceeded = value
                RaisePropertyChanged("ReadingSerialSucceeded")
            End Set
        End Property

        Public Property ProceedCommand As UICommand
            Get
                Return _proceedCommand
            End Get
            Private Set(value As UICommand)
                _proceedCommand = value
                RaisePropertyChanged("ProceedCommand")
            End Set
        End Property

        Public Sub New(container As INavigateAWizard, activationModel As IActivateAccuGold, serialReader As IReadTheSerialFromAGDM, messenger As IMessenger)
            MyBase.New(container, messenger)
            If activationModel Is Nothing Then
                Throw New ArgumentNullException("activationModel")
            End If
            If serialReader Is Nothing Then
                Throw New ArgumentNullException("serialReader")
            End If

            _activationModel = activationModel
            _serialReader = serialReader
            ' This handler is the only way read results reach this view model, and it stays
            ' attached for the life of the step.
            AddHandler _serialReader.StateChanged, AddressOf OnSerialReaderStateChanged

            ' Connect and retry share OnConnect and OnCanProceed and differ only in tracking name
            ' and label, so a retry starts a completely fresh read.
            Dim connectRelayCommand As New TrackingRelayCommand(AddressOf OnConnect, AddressOf OnCanProceed, "ActivationWizardViewModel", "ReadoutDigitizerSerial")
            _connectCommand = New UICommand(connectRelayCommand, My.Resources.ViewModelResources.ActivationWizardDialog_ConnectionStep_ConnectButton_Content, "", True)
            Dim retryRelayCommand As New TrackingRelayCommand(AddressOf OnConnect, AddressOf OnCanProceed, "ActivationWizardViewModel", "RetryDigitizerSerialReadout")
            _retryCommand = New UICommand(retryRelayCommand, My.Resources.ViewModelResources.ActivationWizardDialog_ConnectionStep_RetryButton_Content, "", True)
            ' Next also uses OnCanProceed, although it is only installed once a read has finished
            ' and the flag is already cleared.
            Dim nextRelayCommand As New TrackingRelayCommand(AddressOf OnNext, AddressOf OnCanProceed, "ActivationWizardViewModel", "ProceedFromConnectToActivation")
            _nextCommand = New UICommand(nextRelayCommand, My.Resources.ViewModelResources.ActivationWizardDialog_ConnectionStep_ProceedButton_Content, "", True)

            ' Runs after the commands are built, because it installs the connect command as the
            ' first ProceedCommand.
            SetInitialState()
        End Sub


        Private Sub OnSerialReaderStateChanged(sender As Object, e As AGDMSerialStateChangedEventArgs)
            ' Only the fail and success argument types are handled; any other StateChanged
            ' argument leaves the step unchanged.
            If TypeOf e Is AGDMSerialFailStateEventArgs Then
                Log.Log(LogLevel.Debug, "Enter::Fail")
                OnFail()
            ElseIf TypeOf e Is AGDMSerialSuccessStateEventArgs Then
                Log.Log(LogLevel.Debug, "Enter::Success")
                Dim serial As String = DirectCast(e, AGDMSerialSuccessStateEventArgs).Serial
                ' The serial is stored in the activation model the wizard passes in, which is the
                ' same instance the register step reads its computer ID from.
                _activationModel.SetSerial(serial)
                OnSuccess()
            End If
        End Sub

        ''' <summary>
        ''' Writes the fields directly and raises no change notifications, as it runs only from the
        ''' constructor; later changes go through the properties so bindings update.
        ''' </summary>
        Private Sub SetInitialState()
            _connectionState = My.Resources.ViewModelResources.ActivationWizardDialog_ConnectionStep_InitialState
            _readingSerialFailed = False
            _readingSerialSucceeded = False
            _connectingInProcess = False
            _proceedCommand = _connectCommand
        End Sub

        Private Sub OnFail()
            SetFailState()
            ' Turns the button into Retry, whose OnConnect restarts the read from scratch.
            ProceedCommand = _retryCommand
        End Sub

        Private Sub OnSuccess()
            SetSuccessState()
            ' Turns the button into Next, which leaves this step through OnNext.
            ProceedCommand = _nextCommand
        End Sub

        Private Function OnCanProceed() As Boolean
            ' While a read runs, all commands are disabled, which also prevents a second
            ' concurrent read; WPF re-queries this when each Set...State method calls
            ' InvalidateRequerySuggested.
            Return Not _connectingInProcess
        End Function

        Private Sub OnConnect()
            Log.Log(LogLevel.Debug, "Enter")
            ' Invoked from the command on the UI thread, this applies the reading state
            ' immediately. The read's return value is not awaited; the outcome arrives later
            ' through OnSerialReaderStateChanged.
            SetConnectingState()
            _serialReader.ReadSerialAsync()
        End Sub

        Private Sub OnNext()
            ' Moves to the following step in the wizard's list, which
            ' ActivationWizardViewModel.Init builds as start, connect, register.
            NavigateToNextStepCommand.Execute(Nothing)
        End Sub

        Private Sub SetConnectingState()
            ' CheckBeginInvokeOnUI runs the lambda at once on the UI thread and queues it there
            ' otherwise, so this works whichever thread raises the reader's events.
            GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(
                Sub()
                    ConnectionState = My.Resources.ViewModelResources.ActivationWizardDialog_ConnectionStep_ReadingState
                    ReadingSerialSucceeded = False
                    ReadingSerialFailed = False
                    ' Sets the flag OnCanProceed reads, disabling every command until success or
                    ' failure clears it.
                    ConnectingInProcess = True
                    ProceedCommand.Label = My.Resources.ViewModelResources.ActivationWizardDialog_ConnectionStep_ReadingState_ProceedButton_Content
                    ' ProceedCommand is re-raised after its Label changes so bindings on the
                    ' command re-read the new text.
                    RaisePropertyChanged("ProceedCommand")
                    CommandManager.InvalidateRequerySuggested()
                End Sub)
        End Sub

        Private Sub SetSuccessState()
            ' Same UI-thread marshalling as SetConnectingState.
            GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(
                Sub()
                    ConnectionState = My.Resources.ViewModelResources.ActivationWizardDialog_ConnectionStep_FinishedState
                    ' Succeeded and Failed are always set as opposites, and clearing
                    ' ConnectingInProcess re-enables the commands.
                    ReadingSerialSucceeded = True
                    ReadingSerialFailed = False
                    ConnectingInProcess = False
                    ProceedCommand.Label = My.Resources.ViewModelResources.ActivationWizardDialog_ConnectionStep_FinishedState_ProceedButton_Content
                    RaisePropertyChanged("ProceedCommand")
                    CommandManager.InvalidateRequerySuggested()
                End Sub)
        End Sub

        Private Sub SetFailState()
            ' Same UI-thread marshalling as SetConnectingState.
            GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(
                Sub()
                    ConnectionState = My.Resources.ViewModelResources.ActivationWizardDialog_ConnectionStep_ErrorState
                    ReadingSerialSucceeded = False
                    ' Failed is set and Succeeded cleared so the view shows only the error, and
                    ' the cleared progress flag lets Retry run.
                    ReadingSerialFailed = True
                    ConnectingInProcess = False
                    ProceedCommand.Label = My.Resources.ViewModelResources.ActivationWizardDialog_ConnectionStep_ErrorState_ProceedButton_Content
                    RaisePropertyChanged("ProceedCommand")
                    CommandManager.InvalidateRequerySuggested()
                End Sub)
        End Sub

    End Class

End Namespace
