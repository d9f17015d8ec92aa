Imports Talbelia.Astatine.Yukon

Namespace ViewModels.Device


    ''' <summary>
    ''' Shared lookup from each YukonState to what the control bar allows in that state and which
    ''' sound it plays.
    ''' </summary>
    Public NotInheritable Class KlondikeUiStateMapFactory

        ''' <summary>
        ''' Builds one shared dictionary, on demand, that maps device states to KlondikeUiState
        ''' objects holding recording, settings, calibration, skipping, sleep-canceling and sound
        ''' choices. The Default getter is the only public way in. On the first read it calls
        ''' InitMap, which assigns this field, and every later read returns what is already stored.
        ''' Rows come in three shapes: the full eight-argument KlondikeUiState, the six-argument
        ''' KlondikeUiOnlineState without the skipping and sleep-canceling arguments, and the
        ''' offline and online error variants that take only a name string. All of them must be
        ''' assignable to KlondikeUiState to fit the dictionary's value type.
        ''' </summary>
        Private Shared _default As Dictionary(Of YukonState, KlondikeUiState)

        ''' <summary>
        ''' The map is built on first read. After that, every caller gets the same dictionary and
        ''' the same state objects.
        ''' </summary>
        Public Shared ReadOnly Property [Default] As Dictionary(Of YukonState, KlondikeUiState)
            Get
                ' Nothing here means the map has not been built yet. Code inside this class that
                ' needs the map should read it through Default rather than _default, or it may see
                ' Nothing before the first outside read has happened. After InitMap has run once,
                ' this branch is skipped, so the map is built a single time.
                If _default Is Nothing Then
                    ' The collection initializer in InitMap calls Add for each pair. If the same
                    ' YukonState appears in two rows, it throws ArgumentException, and that
                    ' exception surfaces from this getter on the first read. When adding a row,
                    ' check that its key is not already listed, for example among the many error
                    ' states near the end.
                    InitMap()
                End If
                ' Reading this dictionary through its indexer throws KeyNotFoundException for any
                ' YukonState that has no row in InitMap, while TryGetValue returns False instead.
                ' A new YukonState value therefore needs its own row before callers can look it up
                ' with the indexer. The returned object is the shared instance, so changes made
                ' through it are seen by every later caller.
                Return _default
            End Get
        End Property

        ''' <summary>
        ''' Each row pairs one state with a newly constructed object, so no two keys share an
        ''' instance. The full and online shapes take their arguments in the same order: name
        ''' string, two RecordingState values, settings menu state, calibrations combobox state,
        ''' then, in the full shape only, stabilization skipping and sleep canceling, and last the
        ''' sound. Across the eighteen rows that use these shapes, exactly one of the two
        ''' RecordingState values is NotAvailable. For example, Online passes Enabled then
        ''' NotAvailable, and Ready passes NotAvailable then Enabled. Among the full-shape rows,
        ''' only ZeroStabilizing sets CanSkip and only SleepPending sets CanCancel. The remaining
        ''' rows pass just a name to the error variants.
        ''' </summary>
        Private Shared Sub InitMap()
            ' @formatter:off
            _default = New Dictionary(Of YukonState, KlondikeUiState) From {
                {YukonState.Offline, New KlondikeUiState("KlondikeState_Offline", RecordingState.Disabled, RecordingState.NotAvailable, SettingsMenuState.CannotChangeSettings, CalibrationsComboboxState.CalibrationsHidden, StabilizationSkippingState.NotAvailable, SleepCancelingState.NotAvailable, MeasurementStateSound.NoSound)},
                {YukonState.RawReplayFinished, New KlondikeUiState("KlondikeState_RawReplayFinished", RecordingState.Enabled, RecordingState.NotAvailable, SettingsMenuState.CanChangeSettings, CalibrationsComboboxState.CalibrationsHidden, StabilizationSkippingState.NotAvailable, SleepCancelingState.NotAvailable, MeasurementStateSound.ConnectSound)},
                {YukonState.ProfileMeasurementCountReached, New KlondikeUiState("KlondikeState_ProfileMeasurementCountReached", RecordingState.Enabled, RecordingState.NotAvailable, SettingsMenuState.CanChangeSettings, CalibrationsComboboxState.CalibrationsHidden, StabilizationSkippingState.NotAvailable, SleepCancelingState.NotAvailable, MeasurementStateSound.ConnectSound)},
                {YukonState.Connecting, New KlondikeUiOnlineState("KlondikeState_Connecting", RecordingState.Disabled, RecordingState.NotAvailable, SettingsMenuState.CannotChangeSettings, CalibrationsComboboxState.CalibrationsHidden, MeasurementStateSound.NoSound)},
                {YukonState.Disconnecting, New KlondikeUiOnlineState("KlondikeState_Disconnecting", RecordingState.Disabled, RecordingState.NotAvailable, SettingsMenuState.CannotChangeSettings, CalibrationsComboboxState.CalibrationsHidden, MeasurementStateSound.NoSound)},
                {YukonState.Reconnecting, New KlondikeUiOnlineState("KlondikeState_Reconnecting", RecordingState.Disabled, RecordingState.NotAvailable, SettingsMenuState.CannotChangeSettings, CalibrationsComboboxState.CalibrationsAvailable, MeasurementStateSound.HintSound)},
                {YukonState.Online, New KlondikeUiOnlineState("KlondikeState_Online", RecordingState.Enabled, RecordingState.NotAvailable, SettingsMenuState.CanChangeSettings, CalibrationsComboboxState.CalibrationsAvailable, MeasurementStateSound.NoSound)},
                {YukonState.ReadingCalibration, New KlondikeUiOnlineState("KlondikeState_ReadingCalibration", RecordingState.NotAvailable, RecordingState.Disabled, SettingsMenuState.CannotChangeSettings, CalibrationsComboboxState.CalibrationsAvailable, MeasurementStateSound.NoSound)},
                {YukonState.ZeroInitializing, New KlondikeUiOnlineState("KlondikeState_ZeroInitializing", RecordingState.NotAvailable, RecordingState.Enabled, SettingsMenuState.CanChangeSettings, CalibrationsComboboxState.CanChangeCalibration, MeasurementStateSound.NoSound)},
                {YukonState.ZeroStabilizing, New KlondikeUiState("KlondikeState_ZeroStabilizing", RecordingState.NotAvailable, RecordingState.Enabled, SettingsMenuState.CanChangeSettings, CalibrationsComboboxState.CanChangeCalibration, StabilizationSkippingState.CanSkip, SleepCancelingState.NotAvailable, MeasurementStateSound.ConnectSound)},
                {YukonState.SleepPending, New KlondikeUiState("KlondikeState_SleepPending", RecordingState.NotAvailable, RecordingState.Enabled, SettingsMenuState.CanChangeSettings, CalibrationsComboboxState.CanChangeCalibration, StabilizationSkippingState.NotAvailable, SleepCancelingState.CanCancel, MeasurementStateSound.HintSound)},
                {YukonState.Ready, New KlondikeUiOnlineState("KlondikeState_Ready", RecordingState.NotAvailable, RecordingState.Enabled, SettingsMenuState.CanChangeSettings, CalibrationsComboboxState.CanChangeCalibration, MeasurementStateSound.MeasurementReadySound)},
                {YukonState.Measuring, New KlondikeUiOnlineState("KlondikeState_Measuring", RecordingState.NotAvailable, RecordingState.Enabled, SettingsMenuState.CanChangeSettings, CalibrationsComboboxState.CanChangeCalibration, MeasurementStateSound.MeasurementStartedSound)},
                {YukonState.RetrievingResults, New KlondikeUiOnlineState("KlondikeState_RetrievingResults", RecordingState.NotAvailable, RecordingState.Disabled, SettingsMenuState.CanChangeSettings, CalibrationsComboboxState.CanChangeCalibration, MeasurementStateSound.MeasurementEndedSound)},
                {YukonState.ApplyingSettings, New KlondikeUiOnlineState("KlondikeState_ApplyingSettings", RecordingState.NotAvailable, RecordingState.Enabled, SettingsMenuState.CannotChangeSettings, CalibrationsComboboxState.CalibrationsAvailable, MeasurementStateSound.ConnectSound)},
                {YukonState.DownloadingWave, New KlondikeUiOnlineState("KlondikeState_DownloadingWave", RecordingState.NotAvailable, RecordingState.Disabled, SettingsMenuState.CannotChangeSettings, CalibrationsComboboxState.CalibrationsAvailable, MeasurementStateSound.NoSound)},
                {YukonState.Stopping, New KlondikeUiOnlineState("KlondikeState_Stopping", RecordingState.NotAvailable, RecordingState.Disabled, SettingsMenuState.CannotChangeSettings, CalibrationsComboboxState.CalibrationsHidden, MeasurementStateSound.NoSound)},
                {YukonState.Error, New KlondikeUiOnlineState("KlondikeState_UnknownError", RecordingState.NotAvailable, RecordingState.Disabled, SettingsMenuState.CanChangeSettings, CalibrationsComboboxState.CanChangeCalibration, MeasurementStateSound.NoSound)}, ' @formatter:on
                {YukonState.UnknownError, New KlondikeUiOfflineErrorState("KlondikeState_UnknownError")},
                {YukonState.HostNotFound, New KlondikeUiOfflineErrorState("KlondikeState_HostNotFound")},
                {YukonState.HostNotIdleOnConnect, New KlondikeUiOfflineErrorState("KlondikeState_HostNotIdleOnConnect")},
                {YukonState.ErrorT3NotFound, New KlondikeUiOfflineErrorState("KlondikeState_ErrorT3NotFound")},
                {YukonState.ErrorDeviceDisconnected, New KlondikeUiOfflineErrorState("KlondikeState_HostNotFound")},
                {YukonState.ConnectionAborted, New KlondikeUiOfflineErrorState("KlondikeState_ConnectionAborted")},
                {YukonState.DisconnectingFailed, New KlondikeUiOfflineErrorState("KlondikeState_DisconnectingFailed")},
                {YukonState.CommunicationError, New KlondikeUiOfflineErrorState("KlondikeState_CommunicationError")},
                {YukonState.ErrorT3IsPoweringDown, New KlondikeUiOfflineErrorState("KlondikeState_ErrorT3IsPoweringDown")},
                {YukonState.ErrorT3IsEnteringSleepMode, New KlondikeUiOfflineErrorState("KlondikeState_ErrorT3IsEnteringSleepMode")},
                {YukonState.ErrorT3IsSwitchedOff, New KlondikeUiOfflineErrorState("KlondikeState_ErrorT3IsSwitchedOff")},
                {YukonState.DownloadingWaveFailed, New KlondikeUiOnlineErrorState("KlondikeState_DownloadingWaveFailed")},
                {YukonState.ApplyingSettingsFailed, New KlondikeUiOnlineErrorState("KlondikeState_ApplyingSettingsFailed")},
                {YukonState.ErrorDigitizerGeneral, New KlondikeUiOnlineErrorState("KlondikeState_ErrorDigitizerGeneral")},
                {YukonState.ErrorDigitizerNotConnected, New KlondikeUiOnlineErrorState("KlondikeState_ErrorDigitizerNotConnected")},
                {YukonState.ErrorDigitizerReadingCalibrationsFailed, New KlondikeUiOnlineErrorState("KlondikeState_ErrorDigitizerReadingCalibrationsFailed")},
                {YukonState.ErrorDigitizerCalibrationMissing, New KlondikeUiOnlineErrorState("KlondikeState_ErrorDigitizerCalibrationMissing")},
                {YukonState.ErrorDigitizerNoSensorsConnected, New KlondikeUiOnlineErrorState("KlondikeState_ErrorDigitizerNoSensorsConnected")},
                {YukonState.ErrorDigitizerSamplingFailed, New KlondikeUiOnlineErrorState("KlondikeState_ErrorDigitizerSamplingFailed")},
                {YukonState.ErrorDigitizerDataLoss, New KlondikeUiOnlineErrorState("KlondikeState_ErrorDigitizerDataLoss")},
                {YukonState.ErrorDigitizerZeroOutOfRange, New KlondikeUiOnlineErrorState("KlondikeState_ErrorDigitizerZeroOutOfRange")},
                {YukonState.ErrorDigitizerConnectionLost, New KlondikeUiOnlineErrorState("KlondikeState_ErrorDigitizerConnectionLost")},
                {YukonState.ErrorDigitizerNoValidTriggerSensor, New KlondikeUiOnlineErrorState("KlondikeState_ErrorDigitizerNoValidTriggerSensor")},
                {YukonState.ErrorDigitizerMaxDurationExceeded, New KlondikeUiOnlineErrorState("KlondikeState_ErrorDigitizerMaxDurationExceeded")},
                {YukonState.ErrorProfileNotFound, New KlondikeUiOnlineErrorState("KlondikeState_ErrorProfileNotFound")},
                {YukonState.ErrorDllLoadingFailed, New KlondikeUiOnlineErrorState("KlondikeState_ErrorDllLoadingFailed")},
                {YukonState.ErrorFtdiDriverFailure, New KlondikeUiOnlineErrorState("KlondikeState_ErrorFtdiDriverFailure")},
                {YukonState.ErrorSensorChecksumInvalid, New KlondikeUiOnlineErrorState("KlondikeState_ErrorSensorChecksumInvalid")},
                {YukonState.ErrorAgdmUsbVoltageInsufficient, New KlondikeUiOnlineErrorState("KlondikeState_ErrorAgdmUsbVoltageInsufficient")},
                {YukonState.ErrorProfileInvalid, New KlondikeUiOnlineErrorState("KlondikeState_ErrorProfileInvalid")},
                {YukonState.ErrorChamberBiasOutOfRange, New KlondikeUiOnlineErrorState("KlondikeState_ErrorChamberBiasOutOfRange")},
                {YukonState.ErrorRawDataFileFailure, New KlondikeUiOnlineErrorState("KlondikeState_ErrorRawDataFileFailure")},
                {YukonState.ErrorSamplesLost, New KlondikeUiOnlineErrorState("KlondikeState_ErrorSamplesLost")},
                {YukonState.ErrorUsbOutOfSync, New KlondikeUiOnlineErrorState("KlondikeState_ErrorUsbOutOfSync")},
                {YukonState.ErrorConverterOverload, New KlondikeUiOnlineErrorState("KlondikeState_ErrorConverterOverload")},
                {YukonState.ErrorAnalyzeFailed, New KlondikeUiOnlineErrorState("KlondikeState_ErrorAnalyzeFailed")},
                {YukonState.ErrorMaBatteryFailure, New KlondikeUiOnlineErrorState("KlondikeState_ErrorMaBatteryFailure")},
                {YukonState.ErrorSensorMissing, New KlondikeUiOnlineErrorState("KlondikeState_ErrorSensorMissing")},
                {YukonState.ErrorCloseUsbFailed, New KlondikeUiOnlineErrorState("KlondikeState_ErrorCloseUsbFailed")},
                {YukonState.ErrorLegacyAgmsNotSupported, New KlondikeUiOnlineErrorState("KlondikeState_ErrorLegacyAgmsNotSupported")},
                {YukonState.ErrorOriginalAgmsRequired, New KlondikeUiOnlineErrorState("KlondikeState_ErrorOriginalAgmsRequired")},
                {YukonState.ErrorFileTransferFailed, New KlondikeUiOnlineErrorState("KlondikeState_ErrorFileTransferFailed")}
            }
        End Sub

        ''' <summary>
        ''' Only shared members are used; the private constructor keeps the class from being
        ''' instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

    End Class
End Namespace
