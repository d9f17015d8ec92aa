/*
 * Contract with a paired StartRecording and StopRecording call for recording that is started and
 * stopped by hand.
 */
namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface ICanManualRecordMeasurements
    {
        void StartRecording();
        void StopRecording();
    }
}
