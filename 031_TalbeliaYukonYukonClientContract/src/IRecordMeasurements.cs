using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Interface that reports measurement data from attached hardware.
    /// </summary>
    public interface IRecordMeasurements
    {
        /// <summary>
        /// Reports beginning of a new exposure.
        /// </summary>
        event EventHandler<YukonDataEventArgs> NewExposureStarted;

        /// <summary>
        /// Reports that measurement data has been available.
        /// </summary>
        event EventHandler<YukonDataEventArgs> RealTimeValuesUpdated;

        /// <summary>
        /// Reports results of a finished exposure.
        /// </summary>
        event EventHandler<YukonDataEventArgs> FinishedMeasurement;

        /// <summary>
        /// Tells the digitizer to start recording measurements.
        /// </summary>
        void StartRecording();

        /// <summary>
        /// Tells the digitizer to stop measurement recording.
        /// </summary>
        void StopRecording();
    }
}
