namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    /// <summary>
    /// Used to cancel a pending sleep
    /// </summary>
    public interface ICanCancelPendingSleep
    {
        /// <summary>
        /// The contract includes no state check; any rule about when to call it is the
        /// implementer's.
        /// </summary>
        void CancelSleepPending();
    }
}
