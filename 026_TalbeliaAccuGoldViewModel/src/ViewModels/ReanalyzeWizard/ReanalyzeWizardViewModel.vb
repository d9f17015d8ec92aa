' Hosts the three-step reanalysis wizard for one existing measurement: change settings,
' processing, and review. It builds the steps in that order and passes itself as both navigation
' container and wizard, so the steps can read the original measurement and settings wrapper and
' call back into it. Cancelling only sends CloseReanalyzeWizardMessage and leaves closing to
' whoever handles that message.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers.Wizard
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

Namespace ViewModels.ReanalyzeWizard
    Public Class ReanalyzeWizardViewModel
        Inherits WizardContainerViewModelBase

        Private Shared ReadOnly Log As New Obdedex.LogWrapper.Logger()
        Private ReadOnly _originalMeasurement As SingleMeasurement
        Private ReadOnly _settingsWrapper As SettingsWrapper
        Private _cancelCommand As New GalaSoft.MvvmLight.Command.RelayCommand(AddressOf CancelWizard)

        Public Sub New(ByVal originalMeasurement As SingleMeasurement, ByVal settingsWrapper As SettingsWrapper, ByVal messenger As IMessenger)
            MyBase.New(messenger)
            Me._originalMeasurement = originalMeasurement
            Me._settingsWrapper = settingsWrapper
            ' Init runs last because the steps read the fields set just before it; for example,
            ' the review step's constructor reads SettingsWrapper.
            Init()
        End Sub

        Public ReadOnly Property OriginalMeasurement As SingleMeasurement
            Get
                Return _originalMeasurement
            End Get
        End Property

        Public ReadOnly Property CancelCommand() As RelayCommand
            Get
                Return _cancelCommand
            End Get
        End Property

        Public Overrides Sub CancelWizard()
            Log.Log(LogLevel.Trace, "Enter")
            MessengerInstance.Send(New CloseReanalyzeWizardMessage())
        End Sub

        Protected Overrides Sub Init()
            Dim chngSettings = New ReanalyzeWizardChangeSettingsStep(Me, Me, MessengerInstance)
            Dim processing = New ReanalyzeWizardProcessingStep(Me, Me, MessengerInstance )
            Dim reviewResult = New ReanalyzeWizardReviewResultStep(Me, Me, MessengerInstance)

            ' Array order is the navigation order, and NavigateToStartStep relies on the settings
            ' step being first.
            Me.InitSteps(New WizardStepViewModelBase() {chngSettings, processing, reviewResult})

        End Sub

        Public Sub NavigateToStartStep()
            Log.Log(LogLevel.Trace, "Enter")
            Steps.MoveCurrentToFirst()
            ' IsSelected is called explicitly on the new current step so that its selection logic
            ' runs again.
            CType(Steps.CurrentItem, WizardStepViewModelBase).IsSelected()
        End Sub

        Public ReadOnly Property SettingsWrapper As SettingsWrapper
            Get
                Return Me._settingsWrapper
            End Get
        End Property

    End Class
End Namespace
