' View model for the trial banner: it shows whether a trial or a temporary activation applies,
' gives a localized text for the measurements left, and offers a command that asks for the
' activation wizard. It never keeps a trial object. Each getter fetches the current one by sending
' GetTrialModeMessage and using whatever the responder passes back, or an unlocked trial if no one
' answers. The refresh and language-change messages only raise PropertyChanged, so bindings read
' the getters again.
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.Astatine.CryptoStore
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking

Public Class TrialStatusViewModel
    Inherits ViewModelBase
    ''' <summary>
    ''' Written and read only inside MeasurementsLeft, and overwritten on every read of that
    ''' property.
    ''' </summary>
    Private _measurementsLeftCount As Integer
    Public ReadOnly Property IsTrialModeMessageVisible As Boolean
        Get
            ' The banner shows for an active trial or for a temporary activation.
            With GetTrialMode()
                Return .IsTrialModeActive OrElse .IsTemporary
            End With
        End Get
    End Property

    Public ReadOnly Property ShowTrialModeUnlockButton As Boolean
        Get
            ' A temporary activation hides the unlock button.
            Return Not GetTrialMode.IsTemporary
        End Get
    End Property

    Public ReadOnly Property MeasurementsLeft As String
        Get
            With GetTrialMode()
                _measurementsLeftCount = .MeasurementsRemainingCount
                ' Worked cases: a temporary activation gives its own text whatever the count; 25
                ' left gives DueLater, 5 gives DueSoon, 1 gives OneLeft, and 0 or a negative count
                ' gives DueNow.
                If .IsTemporary Then
                    Return My.Resources.ViewModelResources.Activation_TrialMode_TemporaryActivation
                ElseIf _measurementsLeftCount > 10 Then
                    Return String.Format(My.Resources.ViewModelResources.Activation_MeasurementsLeft_DueLater, _measurementsLeftCount)
                ElseIf _measurementsLeftCount > 1 Then
                    Return String.Format(My.Resources.ViewModelResources.Activation_MeasurementsLeft_DueSoon, _measurementsLeftCount)
                ElseIf _measurementsLeftCount = 1 Then
                    Return String.Format(My.Resources.ViewModelResources.Activation_MeasurementsLeft_OneLeft, _measurementsLeftCount)
                Else
                    Return My.Resources.ViewModelResources.Activation_MeasurementsLeft_DueNow
                End If
            End With
        End Get
    End Property

    ''' <summary>
    ''' Created once per instance; invoking it sends StartActivationWizardMessage.
    ''' </summary>
    Public ReadOnly Property StartActivationWizardCommand As RelayCommand = New TrackingRelayCommand(AddressOf OnStartActivationWizard, "TrialStatusViewModel", "StartActivationWizzard")

    Public Sub New(ByVal messenger As IMessenger)
        MyBase.New(messenger)
        ' Registrations use the injected messenger, while sends go through MessengerInstance from
        ' the base class.
        messenger.Register(Of RequestTrialStatusRefreshMessage)(Me, AddressOf OnRequestTrialStatusRefreshMessage)
        messenger.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnDisplayLanguageChangedMessage)
    End Sub

    ''' <summary>
    ''' Only the count text depends on the language, so it is the only property raised here.
    ''' </summary>
    Private Sub OnDisplayLanguageChangedMessage(ByVal obj As DisplayLanguageChangedMessage)
        RaisePropertyChanged(NameOf(MeasurementsLeft))
    End Sub

    Private Sub OnRequestTrialStatusRefreshMessage(ByVal obj As RequestTrialStatusRefreshMessage)
        RaisePropertyChanged(NameOf(IsTrialModeMessageVisible))
        RaisePropertyChanged(NameOf(MeasurementsLeft))
    End Sub

    Private Sub OnStartActivationWizard()
        MessengerInstance.Send(New StartActivationWizardMessage)
    End Sub

    Private Function GetTrialMode() As IAmATrialMode
        ' This default is returned unless a recipient invokes the callback during Send, which
        ' replaces the local variable before it is returned.
        Dim currentTrialMode As IAmATrialMode = Helpers.TrialMode.CreateUnlockedTrial()
        MessengerInstance.Send(New GetTrialModeMessage(Sub(trialMode) currentTrialMode = trialMode))
        Return currentTrialMode
    End Function
End Class
