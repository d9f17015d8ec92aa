' Translates the concrete state classes from the Klondike client and Wi-Fi contracts into the
' KlondikeState values the view model works with. A single shared dictionary keyed by Type is
' built on the first read of Default and reused afterwards. Lookups match types exactly, so a type
' that is not listed, including a subclass of a listed one, has no entry. Several state types can
' share one KlondikeState, and the class has only shared members.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeWifi.Contracts

Namespace Klondike
Public NotInheritable Class KlondikeStateMap

#Region "private fields"

    ''' <summary>
    ''' Nothing until Default is first read; after that it holds the filled map.
    ''' </summary>
    Private Shared _default As Dictionary(Of Type, KlondikeState)

#End Region

#Region "properties"

    Public Shared ReadOnly Property [Default] As Dictionary(Of Type, KlondikeState)
        Get
            If _default Is Nothing Then
                ' Add throws if a type is already present, so each state type may be listed only
                ' once. To change the mapping of a class, edit its existing line rather than
                ' adding another.
                _default = New Dictionary(Of Type, KlondikeState)
                ' These are the steps of setting up a connection, from connecting through Wi-Fi
                ' scanning, joining and stabilizing, to starting the service.
                _default.Add(GetType(ConnectingState), KlondikeState.Connecting)
                _default.Add(GetType(ScanningForWifiState), KlondikeState.ScanningForWifi)
                _default.Add(GetType(JoiningWifiState), KlondikeState.JoiningWifi)
                _default.Add(GetType(WifiStabilizingState), KlondikeState.WifiStabilizing)
                _default.Add(GetType(StartingKlondikeServiceState), KlondikeState.StartingKlondikeService)

                ' Connected-session states. Offline and Reconnecting have their own values rather
                ' than error values.
                _default.Add(GetType(ConnectedState), KlondikeState.Connected)
                _default.Add(GetType(DisconnectingState), KlondikeState.Disconnecting)
                _default.Add(GetType(OfflineState), KlondikeState.Offline)
                _default.Add(GetType(ReconnectingState), KlondikeState.Reconnecting)
                _default.Add(GetType(StoppingKlondikeServiceState), KlondikeState.StoppingKlondikeService)

                ' Calibration reading and zeroing states, each with its own value.
                _default.Add(GetType(ReadingCalibrationState), KlondikeState.ReadingCalibration)
                _default.Add(GetType(ZeroInitializingState), KlondikeState.ZeroInitializing)
                _default.Add(GetType(ZeroStabilizingState), KlondikeState.ZeroStabilizing)

                ' Many-to-one entries: waiting for an external trigger still shows as Ready, and
                ' free-run measuring shows as Measuring. Consumers therefore cannot tell these
                ' pairs apart from the KlondikeState alone.
                _default.Add(GetType(ReadyState), KlondikeState.Ready)
                _default.Add(GetType(ReadyForExternalTriggerState), KlondikeState.Ready)
                _default.Add(GetType(MeasuringState), KlondikeState.Measuring)
                _default.Add(GetType(FreeRunMeasuringState), KlondikeState.Measuring)
                _default.Add(GetType(RetrievingResultsState), KlondikeState.RetrievingResults)
                _default.Add(GetType(ApplyingSettingsState), KlondikeState.ApplyingSettings)
                _default.Add(GetType(DownloadingWaveState), KlondikeState.DownloadingWave)
                _default.Add(GetType(SleepPendingState), KlondikeState.SleepPending)

                ' ConnectionErrorState maps to the plain Error value, while each of the more
                ' specific failures below gets its own Error-prefixed value.
                _default.Add(GetType(ConnectionErrorState), KlondikeState.Error)

                _default.Add(GetType(NoWifiAdapterAvailableErrorState), KlondikeState.ErrorNoWifiAdapterAvailable)
                _default.Add(GetType(WifiNotFoundErrorState), KlondikeState.ErrorWifiNotFound)
                _default.Add(GetType(MoreThanOneWifiFoundErrorState), KlondikeState.ErrorMoreThanOneWifiFound)
                _default.Add(GetType(WifiAutoJoinFailedErrorState), KlondikeState.ErrorWifiAutoJoinFailed)

                _default.Add(GetType(KlondikeServiceStartFailedErrorState), KlondikeState.ErrorKlondikeServiceStartFailed)

                ' ConnectionAbortedState, DisconnectingFailedState and SleepImminentState also map
                ' to Error-prefixed values. SleepImminentState differs from SleepPendingState
                ' above, which maps to the non-error SleepPending.
                _default.Add(GetType(HostNotFoundErrorState), KlondikeState.ErrorHostNotFound)
                _default.Add(GetType(NuggetNotFoundErrorState), KlondikeState.ErrorNuggetNotFound)
                _default.Add(GetType(ConnectionAbortedState), KlondikeState.ErrorConnectionAborted)
                _default.Add(GetType(DisconnectingFailedState), KlondikeState.ErrorDisconnectingFailed)
                _default.Add(GetType(CommunicationErrorState), KlondikeState.ErrorCommunicationError)
                _default.Add(GetType(DownloadingWaveFailedState), KlondikeState.ErrorDownloadingWaveFailed)
                _default.Add(GetType(ApplyingSettingsFailedState), KlondikeState.ErrorApplyingSettingsFailed)
                _default.Add(GetType(SleepImminentState), KlondikeState.ErrorNuggetIsEnteringSleepMode)
                _default.Add(GetType(NuggetIsPoweringDownState), KlondikeState.ErrorNuggetIsPoweringDown)
                _default.Add(GetType(NuggetIsSwitchedOffState), KlondikeState.ErrorNuggetIsSwitchedOff)

                ' DigitizerErrorState is the general case, and each remaining digitizer type maps
                ' to its own specific error value.
                _default.Add(GetType(DigitizerErrorState), KlondikeState.ErrorDigitizerGeneral)
                _default.Add(GetType(DigitizerErrorNotConnected), KlondikeState.ErrorDigitizerNotConnected)
                _default.Add(GetType(DigitizerErrorReadingCalibrationsFailed), KlondikeState.ErrorDigitizerReadingCalibrationsFailed)
                _default.Add(GetType(DigitizerErrorCalibrationMissing), KlondikeState.ErrorDigitizerCalibrationMissing)
                _default.Add(GetType(DigitizerErrorNoSensorsConnected), KlondikeState.ErrorDigitizerNoSensorsConnected)
                _default.Add(GetType(DigitizerErrorSamplingFailed), KlondikeState.ErrorDigitizerSamplingFailed)
                _default.Add(GetType(DigitizerErrorDataLoss), KlondikeState.ErrorDigitizerDataLoss)
                _default.Add(GetType(DigitizerErrorZeroOutOfRange), KlondikeState.ErrorDigitizerZeroOutOfRange)
                _default.Add(GetType(DigitizerErrorConnectionLost), KlondikeState.ErrorDigitizerConnectionLost)
                _default.Add(GetType(DigitizerErrorNoValidTriggerSensor), KlondikeState.ErrorDigitizerNoValidTriggerSensor)
                _default.Add(GetType(DigitizerErrorMaxDurationExceeded), KlondikeState.ErrorDigitizerMaxDurationExceeded)
            End If

            Return _default
        End Get
    End Property

#End Region

#Region "constructors"

    Private Sub New()
        'Don't allow creating objects of this type
    End Sub

#End Region
End Class
End Namespace
