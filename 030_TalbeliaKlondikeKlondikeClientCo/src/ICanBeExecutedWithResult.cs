/*
 * Command contract whose Execute takes no argument and returns a value of type T.
 */
namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface ICanBeExecutedWithResult<T>
    {
        T Execute();
    }
}
