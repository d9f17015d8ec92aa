' Describes how the Klondike UI should look in one device state. Each instance stores a resource
' key for the status text and several flags: the start and stop recording states, the settings
' menu state, calibrations combobox visibility, stabilization skipping, sleep cancelling and the
' sound to play. Instances are immutable after construction. The text is looked up in
' KlondikeResources each time it is read, so it follows the UI culture current at read time.
' KlondikeUiStateWithPrefix prepends a second resource as "prefix - text". The online and offline
' error states fix that prefix and most of the flags. KlondikeUiOnlineState fixes stabilization
' skipping and sleep cancelling to NotAvailable.
Imports Talbelia.AccuGold.ViewModel.My.Resources

Namespace ViewModels.Device

    Public Class KlondikeUiState

        ''' <summary>
        ''' Holds the resource key, not the text; the lookup is deferred to StateText and
        ''' GetStateTextOnly.
        ''' </summary>
        Private ReadOnly _stateTextRessource As String
        Private ReadOnly _startRecordingState As RecordingState
        Private ReadOnly _stopRecordingState As RecordingState
        Private ReadOnly _settingsMenuState As SettingsMenuState
        Private ReadOnly _calibrationsComboboxState As CalibrationsComboboxState
        Private ReadOnly _canSkipStabilization As StabilizationSkippingState
        Private ReadOnly _canCancelSleeping As SleepCancelingState
        Private ReadOnly _measurementStateSound As MeasurementStateSound

        Public Sub New(stateTextResource As String, startRecordingState As RecordingState, stopRecordingState As RecordingState, settingsMenuState As SettingsMenuState, calibrationsComboboxState As CalibrationsComboboxState, canSkipStabilization As StabilizationSkippingState, canCancelSleeping As SleepCancelingState, measurementStateSound As MeasurementStateSound)
            _stateTextRessource = stateTextResource
            _startRecordingState = startRecordingState
            _stopRecordingState = stopRecordingState
            _settingsMenuState = settingsMenuState
            _calibrationsComboboxState = calibrationsComboboxState
            _canSkipStabilization = canSkipStabilization
            _canCancelSleeping = canCancelSleeping
            _measurementStateSound = measurementStateSound
        End Sub

        ''' <summary>
        ''' Overridable so prefixed subclasses can change the displayed text.
        ''' ResourceManager.GetString returns Nothing for an unknown key, so a wrong key yields an
        ''' empty label rather than an exception.
        ''' </summary>
        Public Overridable ReadOnly Property StateText As String
            Get
                Return KlondikeResources.ResourceManager.GetString(_stateTextRessource)
            End Get
        End Property

        Public ReadOnly Property StartRecordingState As RecordingState
            Get
                Return _startRecordingState
            End Get
        End Property

        Public ReadOnly Property StopRecordingState As RecordingState
            Get
                Return _stopRecordingState
            End Get
        End Property

        Public ReadOnly Property SettingsMenuState As SettingsMenuState
            Get
                Return _settingsMenuState
            End Get
        End Property

        Public ReadOnly Property CalibrationsComboboxState As CalibrationsComboboxState
            Get
                Return _calibrationsComboboxState
            End Get
        End Property

        Public ReadOnly Property CanSkipStabilization As StabilizationSkippingState
            Get
                Return _canSkipStabilization
            End Get
        End Property

        Public ReadOnly Property CanCancelSleeping As SleepCancelingState
            Get
                Return _canCancelSleeping
            End Get
        End Property

        Public ReadOnly Property MeasurementStateSound As MeasurementStateSound
            Get
                Return _measurementStateSound
            End Get
        End Property

        ''' <summary>
        ''' Exposes the raw key, for example so callers can compare states by key instead of by
        ''' localized text.
        ''' </summary>
        Public ReadOnly Property StateTextRessource As String
            Get
                Return _stateTextRessource
            End Get
        End Property

        ''' <summary>
        ''' Repeats the base lookup without going through the overridable StateText. On a prefixed
        ''' subclass this returns only the unprefixed text.
        ''' </summary>
        Public Function GetStateTextOnly() As String
            Return KlondikeResources.ResourceManager.GetString(_stateTextRessource)
        End Function

    End Class

    Public Class KlondikeUiStateWithPrefix
        Inherits KlondikeUiState

        ''' <summary>
        ''' Also a resource key, resolved on each read.
        ''' </summary>
        Private ReadOnly _stateTextPrefixResource As String

        Public Sub New(stateTextResource As String, stateTextPrefixResouce As String, startRecordingState As RecordingState, stopRecordingState As RecordingState, settingsMenuState As SettingsMenuState, calibrationsComboboxState As CalibrationsComboboxState, canSkipStabilization As StabilizationSkippingState, canCancelSleeping As SleepCancelingState, measurementStateSound As MeasurementStateSound)
            MyBase.New(stateTextResource, startRecordingState, stopRecordingState, settingsMenuState, calibrationsComboboxState, canSkipStabilization, canCancelSleeping, measurementStateSound)
            _stateTextPrefixResource = stateTextPrefixResouce
        End Sub

        Public Overrides ReadOnly Property StateText As String
            Get
                ' With prefix key P resolving to "Offline" and the base text "No device", this
                ' produces "Offline - No device". If the prefix key is missing, String.Format
                ' renders Nothing as empty and yields " - No device".
                Return String.Format("{0} - {1}", KlondikeResources.ResourceManager.GetString(_stateTextPrefixResource), MyBase.StateText)
            End Get
        End Property

    End Class

    Public Class KlondikeUiOnlineErrorState
        Inherits KlondikeUiStateWithPrefix

        Public Sub New(stateTextResource As String)
            ' Global-qualified names are needed because the inherited properties
            ' SettingsMenuState, CalibrationsComboboxState and MeasurementStateSound would
            ' otherwise shadow the enum types of the same names. This error still lets recording
            ' start and settings change; stop is unavailable, calibrations are hidden and the
            ' error sound plays.
            MyBase.New(stateTextResource, "KlondikeState_Offline", RecordingState.Enabled, RecordingState.NotAvailable,
                       Global.Talbelia.AccuGold.ViewModel.ViewModels.Device.SettingsMenuState.CanChangeSettings,
                       Global.Talbelia.AccuGold.ViewModel.ViewModels.Device.CalibrationsComboboxState.CalibrationsHidden,
                       StabilizationSkippingState.NotAvailable, SleepCancelingState.NotAvailable,
                       Global.Talbelia.AccuGold.ViewModel.MeasurementStateSound.ErrorSound)
        End Sub

    End Class

    Public Class KlondikeUiOfflineErrorState
        Inherits KlondikeUiStateWithPrefix

        Public Sub New(stateTextResource As String)
            ' Same prefix key as the online error, but recording start is Disabled and settings
            ' cannot be changed.
            MyBase.New(stateTextResource, "KlondikeState_Offline", RecordingState.Disabled, RecordingState.NotAvailable,
                       Global.Talbelia.AccuGold.ViewModel.ViewModels.Device.SettingsMenuState.CannotChangeSettings,
                       Global.Talbelia.AccuGold.ViewModel.ViewModels.Device.CalibrationsComboboxState.CalibrationsHidden,
                       StabilizationSkippingState.NotAvailable, SleepCancelingState.NotAvailable,
                       Global.Talbelia.AccuGold.ViewModel.MeasurementStateSound.ErrorSound)
        End Sub

    End Class

    Public Class KlondikeUiOnlineState
        Inherits KlondikeUiState

        ''' <summary>
        ''' Parameters named like their types still resolve as types in the parameter list. Only
        ''' stabilization skipping and sleep cancelling are forced to NotAvailable.
        ''' </summary>
        Public Sub New(stateTextResource As String, startRecordingState As RecordingState, stopRecordingState As RecordingState, SettingsMenuState As SettingsMenuState, CalibrationsComboboxState As CalibrationsComboboxState, MeasurementStateSound As MeasurementStateSound)
            MyBase.New(stateTextResource, startRecordingState, stopRecordingState, SettingsMenuState, CalibrationsComboboxState, StabilizationSkippingState.NotAvailable, SleepCancelingState.NotAvailable, MeasurementStateSound)
        End Sub

    End Class

End Namespace
