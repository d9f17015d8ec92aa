' Backs the wizard step where the user enters an activation key or opens the online registration
' page for this computer. The computer ID comes from the activation model and is reformatted with
' dashes for display. It is refreshed whenever the model raises SerialChanged, which ties this
' step to the serial stored by the connect step. Unlocking checks the key with the activation
' model and sets three result flags. After each attempt exactly one of those flags is true. A
' valid key also unlocks trial mode.
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Helpers.Wizard
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.ActivationWizard

    Public Class ActivationWizardRegisterStep
        Inherits WizardStepViewModelBase

        Private ReadOnly _activationWizard As ActivationWizardViewModel
        Private ReadOnly _processStarter As IStartAProcess
        Private ReadOnly _activationModelAdapter As IActivateAccuGold
        Private ReadOnly _trialModeAdapter As IAdaptTheTrialMode
        Private ReadOnly _unlockCommand As RelayCommand
        Private ReadOnly _navigateToStartCommand As RelayCommand
        Private ReadOnly _openRegistrationLinkCommand As RelayCommand

        Private _computerID As String
        Private _isActivationkeyInvalid As Boolean
        Private _isActivationKeyValidForDifferentProduct As Boolean
        Private _isActivated As Boolean
        Private _activationKey As String


        Public Sub New(container As INavigateAWizard, activationModel As IActivateAccuGold, processStarter As IStartAProcess, activationWizard As ActivationWizardViewModel, trialModeAdapter As IAdaptTheTrialMode, messenger As IMessenger)
            MyBase.New(container, messenger)
            If activationModel Is Nothing Then
                Throw New ArgumentNullException("activationModel")
            End If
            If processStarter Is Nothing Then
                Throw New ArgumentNullException("processStarter")
            End If
            If activationWizard Is Nothing Then
                Throw New ArgumentNullException("activationWizard")
            End If
            If trialModeAdapter Is Nothing Then
                Throw New ArgumentNullException("trialModeAdapter")
            End If

            _activationModelAdapter = activationModel
            _activationWizard = activationWizard
            _trialModeAdapter = trialModeAdapter
            _processStarter = processStarter
            ' When trial mode is not active the step starts out in the activated state.
            _isActivated = Not _trialModeAdapter.IsTrialModeActive
            _isActivationkeyInvalid = False
            _isActivationKeyValidForDifferentProduct = False
            ' Read once here and re-read in OnSerialChanged whenever the model reports a new
            ' serial.
            _computerID = _activationModelAdapter.GetComputerID

            _openRegistrationLinkCommand = New TrackingRelayCommand(AddressOf OnOpenRegistrationLink, "ActivationWizardViewModel", "OpenRegistrationLink")
            ' Returning to the start step is the only one of the three commands built without
            ' tracking.
            _navigateToStartCommand = New RelayCommand(AddressOf OnNavigateToStart)
            _unlockCommand = New TrackingRelayCommand(AddressOf OnUnlock, "ActivationWizardViewModel", "ActivateKey")
            AddHandler _activationModelAdapter.SerialChanged, AddressOf OnSerialChanged
        End Sub


        Private Sub OnNavigateToStart()
            _activationWizard.NavigateToStartStep()
        End Sub

        Private Sub OnOpenRegistrationLink()
            ' The URL is the registration link resource, then the dash-formatted ComputerID, then
            ' a fixed application query string.
            _processStarter.Start(My.Resources.ViewModelResources.RegistrationLink & ComputerID & "?application=accugold3")
        End Sub

        Private Sub OnSerialChanged(sender As Object, e As EventArgs)
            _computerID = _activationModelAdapter.GetComputerID
            ' Raised by hand because ComputerID is a computed read-only property with no setter to
            ' notify.
            RaisePropertyChanged("ComputerID")
        End Sub

        Private Sub OnUnlock()
            ' Both checks run on every attempt. A valid key gives IsActivated True and the other
            ' two flags False. A key valid only for another product gives
            ' IsActivationKeyValidForDifferentProduct True. A key passing neither check gives
            ' IsActivationKeyInvalid True.
            Dim isKeyValid = _activationModelAdapter.IsValidActivationKey(_activationKey)
            Dim isKeyValidForDifferentProduct = _activationModelAdapter.IsActivationKeyOnlyValidForDifferentTalbeliaProduct(_activationKey)
            ' A valid key wins even if the second check also passes, so it is never reported as
            ' belonging to a different product.
            IsActivationKeyValidForDifferentProduct = If(isKeyValid, False, isKeyValidForDifferentProduct)
            IsActivationKeyInvalid = Not isKeyValid AndAlso Not isKeyValidForDifferentProduct
            IsActivated = isKeyValid

            If isKeyValid Then
                _trialModeAdapter.Unlock()
            End If
            ' Sent after every attempt, valid or not, so any listener can re-read the trial
            ' status.
            MyBase.MessengerInstance.Send(Of RequestTrialStatusRefreshMessage)(New RequestTrialStatusRefreshMessage)
        End Sub

        Public Overrides ReadOnly Property IsCancellable As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property StepTitle As String
            Get

                Return My.Resources.ViewModelResources.ActivationWizardDialog_TabTitleRegisterStep
            End Get
        End Property

        Public ReadOnly Property ComputerID As String
            Get
                ' Null or empty IDs pass through unchanged. Otherwise "123456789" becomes
                ' "123456-789" and then "123-456-789". Inserting at 6 first keeps index 3 pointing
                ' at the original position. A non-empty ID needs at least six characters, or
                ' Insert throws.
                Return If(String.IsNullOrEmpty(_computerID), _computerID, _computerID.Insert(6, "-").Insert(3, "-"))
            End Get
        End Property

        Public Property IsActivationKeyInvalid As Boolean
            Get
                Return _isActivationkeyInvalid
            End Get
            Set(value As Boolean)
                _isActivationkeyInvalid = value
                RaisePropertyChanged("IsActivationKeyInvalid")
            End Set
        End Property

        Public Property IsActivationKeyValidForDifferentProduct As Boolean
            Get
                Return _isActivationKeyValidForDifferentProduct
            End Get
            Set(value As Boolean)
                _isActivationKeyValidForDifferentProduct = value
                RaisePropertyChanged("IsActivationKeyValidForDifferentProduct")
            End Set
        End Property

        Public Property IsActivated As Boolean
            Get
                Return _isActivated
            End Get
            Set(value As Boolean)
                _isActivated = value
                RaisePropertyChanged("IsActivated")
            End Set
        End Property

        Public Property ActivationKey As String
            Get
                Return _activationKey
            End Get
            Set(value As String)
                _activationKey = value
                RaisePropertyChanged("ActivationKey")
            End Set
        End Property

        Public ReadOnly Property UnlockCommand As RelayCommand
            Get
                Return _unlockCommand
            End Get
        End Property

        Public ReadOnly Property OpenRegistrationLinkCommand As RelayCommand
            Get
                Return _openRegistrationLinkCommand
            End Get
        End Property

        Public ReadOnly Property NavigateToStartCommand As RelayCommand
            Get
                Return _navigateToStartCommand
            End Get
        End Property

    End Class

End Namespace
