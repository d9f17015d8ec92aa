/*
 * Command contract whose Execute takes one argument of type T and returns nothing.
 */
namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface ICanBeExecutedWithParameter<T>
    {
        void Execute(T data);
    }
}
