/*
 * Abstract root of every client state; a state is identified by its runtime type alone.
 */
namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public abstract class KlondikeStateBase
    {
        /// <summary>
        /// Protected, so only derived state classes can construct it.
        /// </summary>
        protected KlondikeStateBase()
        {
        }
    }
}
