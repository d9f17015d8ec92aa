' Hosts the activation wizard: it builds the start, connect and register steps around shared
' activation, serial-reader, process-starting and trial-mode objects. It also exposes navigation
' methods that the steps call back into. Cancelling does not close anything here. Instead it sends
' a CloseActivationWizardMessage for whoever shows the dialog. Contacting support starts the
' support resource through the process starter.
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Wizard
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

Namespace ViewModels.ActivationWizard

    Public Class ActivationWizardViewModel
        Inherits WizardContainerViewModelBase

        Private ReadOnly _activationModel As IActivateAccuGold
        Private ReadOnly _serialReader As IReadTheSerialFromAGDM
        Private ReadOnly _processStarter As IStartAProcess
        Private ReadOnly _trialModeAdapter As IAdaptTheTrialMode
        Private _cancelCommand As RelayCommand
        Private _contactSupportCommand As RelayCommand
        Private Shared ReadOnly Log As New Logger


        Public ReadOnly Property CancelCommand As RelayCommand
            Get
                Return _cancelCommand
            End Get
        End Property

        Public ReadOnly Property ContactSupportCommand As RelayCommand
            Get
                Return _contactSupportCommand
            End Get
        End Property
        
        Public Sub New(activationModel As IActivateAccuGold, serialReader As IReadTheSerialFromAGDM, trialModeAdapter As IAdaptTheTrialMode, messenger As IMessenger)
            ' Supplies a default ProcessStarter; the other overload lets callers pass their own
            ' IStartAProcess.
            Me.New(activationModel, serialReader, New ProcessStarter(), trialModeAdapter, messenger)
        End Sub

        Public Sub New(activationModel As IActivateAccuGold, _
                       serialReader As IReadTheSerialFromAGDM, _
                       processStarter As IStartAProcess, _
                       trialModeAdapter As IAdaptTheTrialMode, _
                       messenger As IMessenger)
            MyBase.New(messenger)
            _activationModel = activationModel
            _serialReader = serialReader
            _processStarter = processStarter
            _trialModeAdapter = trialModeAdapter
            _cancelCommand = New RelayCommand(AddressOf CancelWizard)
            _contactSupportCommand = New RelayCommand(AddressOf ContactSupport)
            ' Init must run before the trial check, because it fills Steps. Null activation model,
            ' serial reader, process starter or trial-mode adapter are rejected by the step
            ' constructors it calls.
            Init()
            If Not _trialModeAdapter.IsTrialModeActive Then
                ' Outside trial mode the wizard opens on the register step, skipping start and
                ' connect.
                Steps.MoveCurrentToLast()
            End If
        End Sub

        Protected Overrides Sub Init()
            ' The wizard passes itself both as navigation container and as the wizard that the
            ' start and register steps call back into. The connect and register steps receive the
            ' same activation model, which is how a serial read in one reaches the computer ID in
            ' the other.
            Dim startStep As New ActivationWizardStartStep(Me, Me, MyBase.MessengerInstance)
            Dim connectStep As New ActivationWizardConnectStep(Me, _activationModel, _serialReader, MyBase.MessengerInstance)
            Dim registerStep As New ActivationWizardRegisterStep(Me, _activationModel, _processStarter, Me, _trialModeAdapter, MyBase.MessengerInstance)
            ' Order matters: NavigateToStartStep and the non-trial MoveCurrentToLast rely on start
            ' being first and register last.
            Dim wizardSteps() As WizardStepViewModelBase = {startStep, connectStep, registerStep}
            InitSteps(wizardSteps)
        End Sub

        Public Overrides Sub CancelWizard()
            Log.Log(LogLevel.Debug, "Enter")
            MyBase.MessengerInstance.Send(Of CloseActivationWizardMessage)(New CloseActivationWizardMessage())
        End Sub

        Private Sub ContactSupport()
            Log.Log(LogLevel.Debug, "Enter")
            _processStarter.Start(My.Resources.ViewModelResources.TalbeliaSupportContact)
        End Sub

        Public Sub NavigateToActivationStep()
            Log.Log(LogLevel.Debug, "Enter")
            ' Looks the register step up by type, so this does not depend on its position in
            ' Steps.
            Dim registerWizardStep As ActivationWizardRegisterStep = Steps.OfType(Of ActivationWizardRegisterStep).FirstOrDefault()
            Steps.MoveCurrentTo(registerWizardStep)
        End Sub

        ''' <summary>
        ''' whether the serial reader has retrieved the serial from the agdm
        ''' </summary>
        Public Function CanNavigateToActivationStep() As Boolean
            Dim registerWizardStep As ActivationWizardRegisterStep = Steps.OfType(Of ActivationWizardRegisterStep).FirstOrDefault()
            ' Evaluated on every call, so it becomes true as soon as the register step holds a
            ' non-empty formatted ComputerID.
            Return Not String.IsNullOrEmpty(registerWizardStep.ComputerID)
        End Function

        Public Sub NavigateToStartStep()
            Log.Log(LogLevel.Debug, "Enter")
            Steps.MoveCurrentToFirst()
        End Sub
    End Class

End Namespace
