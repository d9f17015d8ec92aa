namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Base class for all yukon states
    /// </summary>
    public abstract class YukonStateBase { }

//---------------- Offline States ----------------//

    /// <summary>
    /// Represents state if yukon session is stopped.
    /// </summary>
    public class OfflineState : YukonStateBase { }

    /// <summary>
    /// Common base for the transitional connect, disconnect and reconnect states, so they can be
    /// tested together with one type check.
    /// </summary>
    public class ConnectionBusyState : YukonStateBase { }

    /// <summary>
    /// Session is establishing its connection to the digitizer.
    /// </summary>
    public class ConnectingState : ConnectionBusyState { }
    
    /// <summary>
    /// Session is closing its connection to the digitizer.
    /// </summary>
    public class DisconnectingState : ConnectionBusyState { }

    /// <summary>
    /// Session is trying again to reach a digitizer that became unavailable.
    /// </summary>
    public class ReconnectingState : ConnectionBusyState { }

    /// <summary>
    /// Base class for all states where the yukon is not for special reasons.
    /// </summary>
    public abstract class OfflineErrorState : OfflineState { }

    /// <summary>
    /// Represents an error state if we have a not connected digitizer and the tablet is about to sleep.
    /// </summary>
    public class SleepImminentErrorState : OfflineErrorState { }

    /// <summary>
    /// Represents an error state if we have a not connected digitizer and the tablet is switched Off.
    /// </summary>
    public class HostIsSwitchedOffErrorState : OfflineErrorState { }

    /// <summary>
    /// Represents an error state if we have a not connected digitizer and the tablet is powering down.
    /// </summary>
    public class HostIsPoweringDownErrorState : OfflineErrorState { }

    /// <summary>
    /// Base class for all connections related error states.
    /// </summary>
    public class ConnectionErrorState : OfflineErrorState { }

    /// <summary>
    /// The connection attempt was refused.
    /// </summary>
    public class ConnectionRefusedErrorState : ConnectionErrorState { }

    /// <summary>
    /// The connection attempt did not finish in time.
    /// </summary>
    public class ConnectionTimedOutErrorState : ConnectionErrorState { }

    /// <summary>
    /// An open connection was aborted.
    /// </summary>
    public class ConnectionAbortedErrorState : ConnectionErrorState { }

    /// <summary>
    /// Closing the connection did not succeed.
    /// </summary>
    public class DisconnectingFailedErrorState : ConnectionErrorState { }

    /// <summary>
    /// Communication over the connection failed.
    /// </summary>
    public class CommunicationErrorState : ConnectionErrorState { }

    /// <summary>
    /// The host was not idle when the connection was started.
    /// </summary>
    public class HostNotIdleOnConnectErrorState : ConnectionErrorState { }

//--------------- Online States ------------------//

    /// <summary>
    /// Marker state for a connected state.
    /// Digitizer is connected and yukon is in a valid state or if the digitizer is unavailable then the session will retry to reconnect.
    /// </summary>
    public class OnlineState : YukonStateBase { }

//------------------- Digitizer States ------------------//

    /// <summary>
    /// Marker state for a connected digitizer.
    /// </summary>
    public abstract class DigitizerState : OnlineState {}

    /// <summary>
    /// Digitizer is connected but not yet processing data or reading mode information.
    /// </summary>
    public class IdleState : DigitizerState {}
    
    /// <summary>
    /// Refreshing digitizer's calibration data.
    /// </summary>
    public class ReadingCalibrationState : DigitizerState {}

    /// <summary>
    /// Initializing digitizer's current zero.
    /// </summary>
    public class ZeroInitializingState : DigitizerState {}

    /// <summary>
    /// Waiting for digitizer's zero drift to stabilize.
    /// </summary>
    public class ZeroStabilizingState : DigitizerState { }
    
    /// <summary>
    /// Digitizer and zero are ready to accept an external trigger.
    /// </summary>
    public class ReadyState : DigitizerState {}

    /// <summary>
    /// Waiting for external trigger.
    /// </summary>
    public class ReadyForExternalTriggerState : ReadyState {}

    /// <summary>
    /// Digitizer is measuring but not in manual mode.
    /// In Multi-Pulse this state is used for non-triggered bars.
    /// </summary>
    public class MeasuringState : DigitizerState {}

    /// <summary>
    /// Digitizer is measuring but not in manual mode.
    /// In multi-pulse this state is used for bars triggered by the system automatically.
    /// </summary>
    public class FreeRunMeasuringState : MeasuringState {}

    /// <summary>
    /// Replay of recorded raw data has reached its end.
    /// </summary>
    public class RawReplayFinishedState : DigitizerState {}

    /// <summary>
    /// The profile's configured measurement count has been reached.
    /// </summary>
    public class ProfileMeasurementCountReachedState : DigitizerState { }

    /// <summary>
    /// Retrieving measurement results from digitizer.
    /// </summary>
    public class RetrievingResultsState : DigitizerState {}

    /// <summary>
    /// Settings are being written to the digitizer.
    /// </summary>
    public class ApplyingSettingsState : DigitizerState {}

    /// <summary>
    /// A full resolution wave is being downloaded.
    /// </summary>
    public class DownloadingWaveState : DigitizerState {}

    /// <summary>
    /// A sleep request is pending and may still be canceled.
    /// </summary>
    public class SleepPendingState : DigitizerState {}

    /// <summary>
    /// The session is stopping the digitizer.
    /// </summary>
    public class StoppingState : DigitizerState {}

    /// <summary>
    /// Measurements are being re-analyzed from the raw data file.
    /// </summary>
    public class ReanalizingRawDataState : DigitizerState {}
//--------------- Digitizer Error States ------------------//

    /// <summary>
    /// Marker state for all states where there occurred a recoverable error.
    /// </summary>
    public abstract class OnlineErrorState : OnlineState {}

    
    /// <summary>
    /// Applying digitizer settings failed.
    /// </summary>
    public class ApplyingSettingsFailedErrorState : OnlineErrorState {}

    /// <summary>
    /// Downloading a full resolution wave did not succeed.
    /// </summary>
    public class DownloadingWaveFailedErrorState : OnlineErrorState {}

    /// <summary>
    /// Base class for there are no settings available.
    /// </summary>
    public abstract class ProfileErrorState : OnlineErrorState {}

    /// <summary>
    /// reading YukonSettings.Info File failed.
    /// </summary>
    public class ProfileErrorLoadingFailed : ProfileErrorState {}
    
    /// <summary>
    /// YukonSettings.Info is test version
    /// </summary>
    public class ProfileErrorProfileInvalid : ProfileErrorState {}

    /// <summary>
    /// A file transfer step did not succeed.
    /// </summary>
    public class FileTransferFailedErrorState : OnlineErrorState {}

    /// <summary>
    /// Base class for errors reported by the digitizer, so all of them can be tested with one type
    /// check.
    /// </summary>
    public class DigitizerErrorState : OnlineErrorState {}

    /// <summary>
    /// Every class below is a distinct digitizer error; callers tell them apart only by type.
    /// </summary>
    public class DigitizerErrorNotConnected : DigitizerErrorState { }
    public class DigitizerErrorReadingCalibrationsFailed : DigitizerErrorState { }
    public class DigitizerErrorCalibrationMissing : DigitizerErrorState { }
    public class DigitizerErrorNoSensorsConnected : DigitizerErrorState { }
    public class DigitizerErrorSamplingFailed : DigitizerErrorState { }
    public class DigitizerErrorExposureTooSoon : DigitizerErrorState { }
    public class DigitizerErrorDataLoss : DigitizerErrorState { }
    public class DigitizerErrorZeroOutOfRange : DigitizerErrorState { }
    public class DigitizerErrorConnectionLost : DigitizerErrorState { }

    /// <summary>
    /// Trigger and duration errors come in a separate group.
    /// </summary>
    public class DigitizerErrorNoValidTriggerSensor : DigitizerErrorState { }
    public class DigitizerErrorMaxDurationExceeded : DigitizerErrorState { }
    public class DigitizerErrorSpecifiedAgdmNotConnected : DigitizerErrorState { }

    /// <summary>
    /// Errors for connected sensors or hardware the digitizer does not support, and for driver,
    /// storage and USB failures.
    /// </summary>
    public class DigitizerErrorConnectedAgmsNotSupported : DigitizerErrorState { }
    public class DigitizerErrorConnectedICNotSupported : DigitizerErrorState { }
    public class DigitizerErrorConnectedDDNotSupported : DigitizerErrorState { }
    public class DigitizerErrorConnectedMASensorNotSupported : DigitizerErrorState { }
    public class DigitizerErrorConnectedAuxSensorNotSupported : DigitizerErrorState { }
    public class DigitizerErrorConnectedLightSensorNotSupported : DigitizerErrorState { }
    public class DigitizerErrorMeasurementStorageFull : DigitizerErrorState { }
    public class DigitizerErrorConnectedLightSensorNotExclusiveSensor : DigitizerErrorState { }
    public class DigitizerErrorDllLoadingFailed : DigitizerErrorState { }
    public class DigitizerErrorFtdiDriverFailure : DigitizerErrorState { }
    public class DigitizerErrorAgdmNotAvailable : DigitizerErrorState { }
    public class DigitizerErrorSensorChecksumInvalid : DigitizerErrorState { }
    public class DigitizerErrorAgdmUsbVoltageInsufficient : DigitizerErrorState { }
    public class DigitizerErrorChamberBiasOutOfRange : DigitizerErrorState { }
    public class DigitizerErrorRawDataFileFailure : DigitizerErrorState { }
    public class DigitizerErrorStopCommandFailed : DigitizerErrorState { }
    public class DigitizerErrorSamplesLost : DigitizerErrorState { }
    public class DigitizerErrorUsbOutOfSync : DigitizerErrorState { }
    public class DigitizerErrorConverterOverload : DigitizerErrorState { }
    public class DigitizerErrorAnalyzeFailed : DigitizerErrorState { }
    public class DigitizerErrorMaBatteryFailure : DigitizerErrorState { }
    public class DigitizerErrorSensorMissing : DigitizerErrorState { }
    public class DigitizerErrorCloseUsbFailed : DigitizerErrorState { }
    public class DigitizerErrorOriginalAgmsRequired : DigitizerErrorState { }
}
