' Holds the current trial state, which is loaded from storage at construction, and keeps it saved,
' tracked and reported. Messenger messages drive the changes. Each added measurement lowers the
' remaining count, a postponement switches to a postponed trial, and Unlock switches to an
' unlocked one. Every change goes through SetNewTrialMode, which saves right away, and is followed
' by TrackTrialMode, which maps the state to a single license type. Other components read the
' state through GetTrialModeMessage or the two read-only properties.
Imports Talbelia.AccuGold.ViewModel.Toast
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.Astatine.CryptoStore
Imports Obdedex.BuildingBlocks.Tracking.Contract
Imports Obdedex.LogWrapper

Namespace Helpers
    Public Class TrialModeAdapter
        Implements IAdaptTheTrialMode

        Private ReadOnly _trialModeStorage As IPersistTheTrialMode
        Private ReadOnly _tracking As ITrackMetadata
        Private ReadOnly _messenger As IMessenger
        Private ReadOnly _settings As SettingsWrapper
        ''' <summary>
        ''' Replaced as a whole by SetNewTrialMode rather than changed in place.
        ''' </summary>
        Private _trialMode As IAmATrialMode
        Private Shared ReadOnly Log As Logger = New Logger()

        Public ReadOnly Property MeasurementsRemainingCount As Integer Implements IAdaptTheTrialMode.MeasurementsRemainingCount
            Get
                Return _trialMode.MeasurementsRemainingCount
            End Get
        End Property

        Public ReadOnly Property IsTrialModeActive As Boolean Implements IAdaptTheTrialMode.IsTrialModeActive
            Get
                Return _trialMode.IsTrialModeActive
            End Get
        End Property

        Public Sub New(trialModeStorage As IPersistTheTrialMode, tracking As ITrackMetadata, messenger As IMessenger, settings As SettingsWrapper)
            If trialModeStorage Is Nothing Then Throw New ArgumentNullException(NameOf(trialModeStorage))
            If tracking Is Nothing Then Throw New ArgumentNullException(NameOf(tracking))
            If settings Is Nothing Then Throw New ArgumentNullException(NameOf(settings))
            If messenger Is Nothing Then Throw New ArgumentNullException(NameOf(messenger))

            _trialModeStorage = trialModeStorage
            _tracking = tracking
            _settings = settings
            _messenger = messenger

            _messenger.Register(Of MeasurementAddedToSessionMessage)(Me, AddressOf OnMeasurementAddedToSession)
            _messenger.Register(Of GetTrialModeMessage)(Me, AddressOf OnGetTrialModeMessage)
            _messenger.Register(Of StartActivationWizardMessage)(Me, AddressOf OnStartActivationWizard)
            _messenger.Register(Of PostponeActivationMessage)(Me, AddressOf OnPostPoneActivationMessage)

            ' CheckTrialModeCookieHealth and TrackTrialMode both read _trialMode, so they must run
            ' after Load.
            _trialMode = _trialModeStorage.Load()
            CheckTrialModeCookieHealth()
            TrackTrialMode()
        End Sub

        Private Sub OnPostPoneActivationMessage(msg As PostponeActivationMessage)
            SetNewTrialMode(TrialMode.CreatePostponedTrial())
            ' Set after saving the postponed trial but before tracking, so an active,
            ' non-temporary trial is reported as PostponedOnline.
            _settings.IsInExtendedTrial = True
            TrackTrialMode()
            Dim toastModel As ToastInfo = New ToastInfo(My.Resources.ViewModelResources.TrialNotificationPostponeTitle, My.Resources.ViewModelResources.TrialNotificationPostponeBody, ToastClosingMode.AutoHide())
            _messenger.Send(New ShowToastMessage(toastModel))
            ' After the toast, the device connection is requested so the user can keep measuring.
            _messenger.Send(Of RequestOpenDeviceConnectionMessage)(New RequestOpenDeviceConnectionMessage())
        End Sub

        Private Sub OnMeasurementAddedToSession(msg As MeasurementAddedToSessionMessage)
            If _trialMode.IsTrialModeActive Then
                ' Clamped at zero. For example, 3 becomes 2, and 0 becomes -1 and then 0, so the
                ' trial stays active with zero left and is tracked as TrialExpired.
                Dim measurementsLeft = _trialMode.MeasurementsRemainingCount - 1
                If measurementsLeft < 0 Then
                    measurementsLeft = 0
                End If

                ' Rebuilt with the same active flag; only the count changes.
                Me.SetNewTrialMode(New TrialMode(measurementsLeft, _trialMode.IsTrialModeActive))
                TrackTrialMode()
                Log.Log(LogLevel.Info, "Measurements Left: " & measurementsLeft)
            End If
        End Sub

        Private Sub SetNewTrialMode(trialMode As IAmATrialMode)
            Log.Log(LogLevel.MainFlow, $"Trial Mode is active '{trialMode.IsTrialModeActive}' with '{trialMode.MeasurementsRemainingCount}' measurements left.")
            _trialMode = trialMode
            ' Saved on every change, so each added measurement during a trial writes to storage.
            _trialModeStorage.Save(_trialMode)
        End Sub

        Private Sub OnGetTrialModeMessage(msg As GetTrialModeMessage)
            ' The reply is a new TrialMode built from the current values, including IsTemporary,
            ' and not the held instance itself.
            msg.Execute(New TrialMode(_trialMode.MeasurementsRemainingCount, _trialMode.IsTrialModeActive, _trialMode.IsTemporary))
        End Sub

        Private Sub OnStartActivationWizard(msg As StartActivationWizardMessage)
            _messenger.Send(Of ShowActivationWizardMessage)(New ShowActivationWizardMessage())
        End Sub

        Public Sub Unlock() Implements IAdaptTheTrialMode.Unlock
            SetNewTrialMode(TrialMode.CreateUnlockedTrial())
            ' Clearing the flag stops the extended-trial branch in TrackTrialMode from choosing
            ' PostponedOnline.
            _settings.IsInExtendedTrial = False
            TrackTrialMode()
        End Sub

        Private Sub CheckTrialModeCookieHealth()
            ' A temporary trial state counts as an unhealthy cookie. The setting is rewritten on
            ' each construction, so it clears once storage loads a non-temporary state.
            _settings.TrialCookieUnhealthy = _trialMode.IsTemporary

            If _settings.TrialCookieUnhealthy Then _messenger.Send(New ShowToastMessage(New ToastWarning(My.Resources.ViewModelResources.Activation_TrialModeCookieUnhealthyWarning, ToastClosingMode.AutoHide())))
        End Sub

        Private Sub TrackTrialMode()
            ' Branch order sets precedence: temporary comes before everything, then extended
            ' trial, then the remaining count. For example, an active, extended trial with 0 left
            ' is tracked as PostponedOnline and not TrialExpired.
            If _trialMode.IsTemporary Then
                _tracking.TrackLicenseData(LicenseType.TrialModeOffline)
            ElseIf _trialMode.IsTrialModeActive AndAlso _settings.IsInExtendedTrial Then
                _tracking.TrackLicenseData(LicenseType.PostponedOnline)
            ElseIf _trialMode.IsTrialModeActive AndAlso _trialMode.MeasurementsRemainingCount > 0 Then
                _tracking.TrackLicenseData(LicenseType.TrialMode)
            ElseIf _trialMode.IsTrialModeActive AndAlso _trialMode.MeasurementsRemainingCount = 0 Then
                _tracking.TrackLicenseData(LicenseType.TrialExpired)
            ElseIf Not _trialMode.IsTrialModeActive Then
                _tracking.TrackLicenseData(LicenseType.Unlocked)
            End If
        End Sub
    End Class
End Namespace
