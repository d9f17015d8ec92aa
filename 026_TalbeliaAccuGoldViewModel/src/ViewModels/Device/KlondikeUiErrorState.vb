' Defines an error UI state whose display text is the only part the caller chooses; every other
' option is fixed.
Namespace ViewModels.Device
    Public Class KlondikeUiErrorState
        Inherits KlondikeUiState

        ''' <summary>
        ''' Passes the text resource on, with recording states Enabled and NotAvailable, settings
        ''' locked, calibrations hidden, stabilization skipping and sleep canceling unavailable, and
        ''' the error sound.
        ''' </summary>
        Public Sub New(stateTextResource As String)
            MyBase.New(stateTextResource,
                       RecordingState.Enabled, RecordingState.NotAvailable,
                       Talbelia.AccuGold.ViewModel.ViewModels.Device.SettingsMenuState.CannotChangeSettings,
                       Talbelia.AccuGold.ViewModel.ViewModels.Device.CalibrationsComboboxState.CalibrationsHidden,
                       StabilizationSkippingState.NotAvailable,
                       SleepCancelingState.NotAvailable,
                       Talbelia.AccuGold.ViewModel.MeasurementStateSound.ErrorSound)
        End Sub

    End Class
End Namespace
