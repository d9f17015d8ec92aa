/*
 * Single-method contract for an operation that can be cancelled through Cancel.
 */
namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface ICanBeCanceled
    {
        void Cancel();
    }
}
