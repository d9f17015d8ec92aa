/*
 * A hierarchy of memberless state classes under KlondikeStateBase, where the runtime type names
 * the state and the base chain groups related states. Every class falls under one of two branches:
 * OfflineState, which covers the finished-run states and the abstract OfflineErrorState family, or
 * ConnectedState, which covers everything else. Type tests with is match all descendants, so a
 * test against a base type also matches its subtypes. Code that branches on state must therefore
 * test the more derived types first.
 */
namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    /// <summary>
    /// Concrete, so a plain offline state can be created. It is also the base of both finished-run
    /// states and of every error state, so `state is OfflineState` holds for all of them.
    /// </summary>
    public class OfflineState : KlondikeStateBase
    {
        public OfflineState()
        {
        }
    }

    /// <summary>
    /// Sits beside OfflineErrorState rather than under it, so an OfflineErrorState test does not
    /// match it.
    /// </summary>
    public class OfflineAfterRawReplayFinishedState : OfflineState
    {
        public OfflineAfterRawReplayFinishedState()
        {
        }
    }

    /// <summary>
    /// A sibling of the raw replay state, with no type relation between the two.
    /// </summary>
    public class OfflineAfterProfileMeasurementCountReachedState : OfflineState
    {
        public OfflineAfterProfileMeasurementCountReachedState()
        {
        }
    }

    /// <summary>
    /// Base of every class here not derived from OfflineState. Because of this, `state is
    /// ConnectedState` also holds for the connecting, disconnecting and reconnecting types.
    /// </summary>
    public class ConnectedState : KlondikeStateBase
    {
        public ConnectedState()
        {
        }
    }

    public class ConnectingState : ConnectedState
    {
        public ConnectingState()
        {
        }
    }

    /// <summary>
    /// DisconnectingState and ReconnectingState are direct children of ConnectedState, not of
    /// ConnectingState, so a ConnectingState test matches neither.
    /// </summary>
    public class DisconnectingState : ConnectedState
    {
        public DisconnectingState()
        {
        }
    }

    public class ReconnectingState : ConnectedState
    {
        public ReconnectingState()
        {
        }
    }

    public class ReadingCalibrationState : ConnectedState
    {
        public ReadingCalibrationState()
        {
        }
    }

    /// <summary>
    /// ZeroInitializingState and ZeroStabilizingState are unrelated siblings, so each one needs its
    /// own type test.
    /// </summary>
    public class ZeroInitializingState : ConnectedState
    {
        public ZeroInitializingState()
        {
        }
    }

    public class ZeroStabilizingState : ConnectedState
    {
        public ZeroStabilizingState()
        {
        }
    }

    /// <summary>
    /// Concrete and also the base of ReadyForExternalTriggerState, so `state is ReadyState` holds
    /// for both. Test the trigger variant first when the two need different handling.
    /// </summary>
    public class ReadyState : ConnectedState
    {
        public ReadyState()
        {
        }
    }

    public class ReadyForExternalTriggerState : ReadyState
    {
        public ReadyForExternalTriggerState()
        {
        }
    }

    /// <summary>
    /// Concrete base of FreeRunMeasuringState, so a MeasuringState test covers both measuring
    /// variants.
    /// </summary>
    public class MeasuringState : ConnectedState
    {
        public MeasuringState()
        {
        }
    }

    public class FreeRunMeasuringState : MeasuringState
    {
        public FreeRunMeasuringState()
        {
        }
    }

    public class RetrievingResultsState : ConnectedState
    {
        public RetrievingResultsState()
        {
        }
    }

    /// <summary>
    /// ApplyingSettingsFailedState is not a subtype of this class; it sits in the offline error
    /// branch, so the two answer `is ConnectedState` differently.
    /// </summary>
    public class ApplyingSettingsState : ConnectedState
    {
        public ApplyingSettingsState()
        {
        }
    }

    public class DownloadingWaveState : ConnectedState
    {
        public DownloadingWaveState()
        {
        }
    }

    /// <summary>
    /// SleepPendingState is a ConnectedState, while SleepImminentState is an offline error, so a
    /// ConnectedState test separates them.
    /// </summary>
    public class SleepPendingState : ConnectedState
    {
        public SleepPendingState()
        {
        }
    }

    /// <summary>
    /// Abstract, so a single `is OfflineErrorState` test covers the connection, digitizer and
    /// profile families as well as the standalone error states.
    /// </summary>
    public abstract class OfflineErrorState : OfflineState
    {
        protected OfflineErrorState()
        {
        }
    }

    /// <summary>
    /// Concrete, so it serves both as a general connection error and as the base of the five
    /// specific ones below, all of which match `is ConnectionErrorState`.
    /// </summary>
    public class ConnectionErrorState : OfflineErrorState
    {
        public ConnectionErrorState()
        {
        }
    }

    public class HostNotFoundErrorState : ConnectionErrorState
    {
        public HostNotFoundErrorState()
        {
        }
    }

    public class NuggetNotFoundErrorState : ConnectionErrorState
    {
        public NuggetNotFoundErrorState()
        {
        }
    }

    public class ConnectionAbortedState : ConnectionErrorState
    {
        public ConnectionAbortedState()
        {
        }
    }

    /// <summary>
    /// Despite its name, it belongs to the connection error family rather than to
    /// DisconnectingState, so `is ConnectedState` is false for it.
    /// </summary>
    public class DisconnectingFailedState : ConnectionErrorState
    {
        public DisconnectingFailedState()
        {
        }
    }

    public class CommunicationErrorState : ConnectionErrorState
    {
        public CommunicationErrorState()
        {
        }
    }

    /// <summary>
    /// This class and the following ones up to NuggetIsSwitchedOffState are direct children of
    /// OfflineErrorState, outside the connection, digitizer and profile families.
    /// </summary>
    public class ApplyingSettingsFailedState : OfflineErrorState
    {
        public ApplyingSettingsFailedState()
        {
        }
    }

    public class NuggetIsPoweringDownState : OfflineErrorState
    {
        public NuggetIsPoweringDownState()
        {
        }
    }

    public class SleepImminentState : OfflineErrorState
    {
        public SleepImminentState()
        {
        }
    }

    public class DownloadingWaveFailedState : OfflineErrorState
    {
        public DownloadingWaveFailedState()
        {
        }
    }

    public class NuggetIsSwitchedOffState : OfflineErrorState
    {
        public NuggetIsSwitchedOffState()
        {
        }
    }


    /// <summary>
    /// Concrete base of the digitizer family, so `is DigitizerErrorState` matches it and every
    /// DigitizerError subtype below.
    /// </summary>
    public class DigitizerErrorState : OfflineErrorState
    {
        public DigitizerErrorState()
        {
        }
    }

    /// <summary>
    /// Belongs to the digitizer family, not to ConnectionErrorState, so `is ConnectionErrorState`
    /// is false for it.
    /// </summary>
    public class DigitizerErrorNotConnected : DigitizerErrorState
    {
        public DigitizerErrorNotConnected()
        {
        }
    }

    /// <summary>
    /// Each digitizer error type is a memberless leaf. The subtype alone tells the errors apart,
    /// and matching one never matches a sibling.
    /// </summary>
    public class DigitizerErrorReadingCalibrationsFailed : DigitizerErrorState
    {
        public DigitizerErrorReadingCalibrationsFailed()
        {
        }
    }

    public class DigitizerErrorCalibrationMissing : DigitizerErrorState
    {
        public DigitizerErrorCalibrationMissing()
        {
        }
    }

    public class DigitizerErrorNoSensorsConnected : DigitizerErrorState
    {
        public DigitizerErrorNoSensorsConnected()
        {
        }
    }

    public class DigitizerErrorSamplingFailed : DigitizerErrorState
    {
        public DigitizerErrorSamplingFailed()
        {
        }
    }

    public class DigitizerErrorExposureTooSoon : DigitizerErrorState
    {
        public DigitizerErrorExposureTooSoon()
        {
        }
    }

    public class DigitizerErrorDataLoss : DigitizerErrorState
    {
        public DigitizerErrorDataLoss()
        {
        }
    }

    public class DigitizerErrorZeroOutOfRange : DigitizerErrorState
    {
        public DigitizerErrorZeroOutOfRange()
        {
        }
    }

    /// <summary>
    /// Despite its name, this is a digitizer error, so a ConnectionErrorState test does not catch
    /// it.
    /// </summary>
    public class DigitizerErrorConnectionLost : DigitizerErrorState
    {
        public DigitizerErrorConnectionLost()
        {
        }
    }

    public class DigitizerErrorNoValidTriggerSensor : DigitizerErrorState
    {
        public DigitizerErrorNoValidTriggerSensor()
        {
        }
    }

    public class DigitizerErrorMaxDurationExceeded : DigitizerErrorState
    {
        public DigitizerErrorMaxDurationExceeded()
        {
        }
    }

    public class DigitizerErrorSpecifiedAgdmNotConnected : DigitizerErrorState
    {
        public DigitizerErrorSpecifiedAgdmNotConnected()
        {
        }
    }

    public class DigitizerErrorConnectedAgmsNotSupported : DigitizerErrorState
    {
        public DigitizerErrorConnectedAgmsNotSupported()
        {
        }
    }

    public class DigitizerErrorConnectedICNotSupported : DigitizerErrorState
    {
        public DigitizerErrorConnectedICNotSupported()
        {
        }
    }

    public class DigitizerErrorConnectedDDNotSupported : DigitizerErrorState
    {
        public DigitizerErrorConnectedDDNotSupported()
        {
        }
    }

    public class DigitizerErrorConnectedMASensorNotSupported : DigitizerErrorState
    {
        public DigitizerErrorConnectedMASensorNotSupported()
        {
        }
    }

    public class DigitizerErrorConnectedAuxSensorNotSupported : DigitizerErrorState
    {
        public DigitizerErrorConnectedAuxSensorNotSupported()
        {
        }
    }

    public class DigitizerErrorConnectedLightSensorNotSupported : DigitizerErrorState
    {
        public DigitizerErrorConnectedLightSensorNotSupported()
        {
        }
    }

    public class DigitizerErrorMeasurementStorageFull : DigitizerErrorState
    {
        public DigitizerErrorMeasurementStorageFull()
        {
        }
    }

    public class DigitizerErrorConnectedLightSensorNotExclusiveSensor : DigitizerErrorState
    {
        public DigitizerErrorConnectedLightSensorNotExclusiveSensor()
        {
        }
    }

    public class DigitizerErrorDllLoadingFailed : DigitizerErrorState
    {
        public DigitizerErrorDllLoadingFailed()
        {
        }
    }

    public class DigitizerErrorFtdiDriverFailure : DigitizerErrorState
    {
        public DigitizerErrorFtdiDriverFailure()
        {
        }
    }

    public class DigitizerErrorAgdmNotAvailable : DigitizerErrorState
    {
        public DigitizerErrorAgdmNotAvailable()
        {
        }
    }

    public class DigitizerErrorSensorChecksumInvalid : DigitizerErrorState
    {
        public DigitizerErrorSensorChecksumInvalid()
        {
        }
    }

    public class DigitizerErrorAgdmUsbVoltageInsufficient : DigitizerErrorState
    {
        public DigitizerErrorAgdmUsbVoltageInsufficient()
        {
        }
    }

    public class DigitizerErrorChamberBiasOutOfRange : DigitizerErrorState
    {
        public DigitizerErrorChamberBiasOutOfRange()
        {
        }
    }

    public class DigitizerErrorRawDataFileFailure : DigitizerErrorState
    {
        public DigitizerErrorRawDataFileFailure()
        {
        }
    }

    public class DigitizerErrorStopCommandFailed : DigitizerErrorState
    {
        public DigitizerErrorStopCommandFailed()
        {
        }
    }

    public class DigitizerErrorSamplesLost : DigitizerErrorState
    {
        public DigitizerErrorSamplesLost()
        {
        }
    }

    public class DigitizerErrorUsbOutOfSync : DigitizerErrorState
    {
        public DigitizerErrorUsbOutOfSync()
        {
        }
    }

    public class DigitizerErrorConverterOverload : DigitizerErrorState
    {
        public DigitizerErrorConverterOverload()
        {
        }
    }

    public class DigitizerErrorAnalyzeFailed : DigitizerErrorState
    {
        public DigitizerErrorAnalyzeFailed()
        {
        }
    }

    public class DigitizerErrorMaBatteryFailure : DigitizerErrorState
    {
        public DigitizerErrorMaBatteryFailure()
        {
        }
    }

    public class DigitizerErrorSensorMissing : DigitizerErrorState
    {
        public DigitizerErrorSensorMissing()
        {
        }
    }

    public class DigitizerErrorCloseUsbFailed : DigitizerErrorState
    {
        public DigitizerErrorCloseUsbFailed()
        {
        }
    }

    /// <summary>
    /// Concrete base of the profile family. `is ProfileErrorState` matches it and both subtypes,
    /// while `is DigitizerErrorState` matches none of them.
    /// </summary>
    public class ProfileErrorState : OfflineErrorState
    {
        public ProfileErrorState()
        {
        }
    }

    /// <summary>
    /// ProfileErrorLoadingFailed and ProfileErrorProfileInvalid are sibling leaves, and each needs
    /// its own type test.
    /// </summary>
    public class ProfileErrorLoadingFailed : ProfileErrorState
    {
        public ProfileErrorLoadingFailed()
        {            
        }
    }

    public class ProfileErrorProfileInvalid : ProfileErrorState
    {
        public ProfileErrorProfileInvalid()
        {            
        }
    }
}
