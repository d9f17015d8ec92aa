/*
 * Three measurement events: new exposure, real-time update and finished measurement. Each one
 * carries its values in a KlondikeDataEventArgs dictionary.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface IRecordKlondikeMeasurements
    {
        event EventHandler<KlondikeDataEventArgs> NewExposureStarted;
        event EventHandler<KlondikeDataEventArgs> RealTimeValuesUpdated;
        event EventHandler<KlondikeDataEventArgs> FinishedMeasurement;
    }
}
