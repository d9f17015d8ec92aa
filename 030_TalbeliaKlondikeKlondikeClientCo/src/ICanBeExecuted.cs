/*
 * Command contract with one Execute that takes no argument and returns nothing.
 */
namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface ICanBeExecuted
    {
        void Execute();
    }
}
