namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Interface to (un)trigger digitizer measurements manually.
    /// </summary>
    public interface ICanManualRecordMeasurements
    {
        /// <summary>
        /// Tells the digitizer to start a measurement manually.
        /// </summary>
        void StartManualRecording();

        /// <summary>
        /// Tells the digitizer to stop a manual measurement.
        /// </summary>
        void StopManualRecording();
    }
}
