/*
 * Contract exposing a single, parameterless update of the measurement profile library.
 */
namespace Talbelia.Yukon.YukonClient.Contracts
{
    public interface ICanUpdateMeasurementProfileLibrary
    {
        void UpdateMeasurementProfileLibrary();
    }
}
