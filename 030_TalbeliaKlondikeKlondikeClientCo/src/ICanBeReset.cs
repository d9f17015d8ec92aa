/*
 * Single-method contract that exposes Reset, with no arguments and no result.
 */
namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface ICanBeReset
    {
        void Reset();
    }
}
