/*
 * Contract that takes a whole KlondikeDataDictionary of settings in one call.
 */
namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface ISetKlondikeSettings
    {
        void SetSettings(KlondikeDataDictionary settings);
    }
}
