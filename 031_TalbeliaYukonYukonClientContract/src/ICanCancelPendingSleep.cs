namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// To cancel a pending sleep request.
    /// </summary>
    public interface ICanCancelPendingSleep
    {
        /// <summary>
        /// Withdraws a sleep request that has not yet taken effect.
        /// </summary>
        void CancelPendingSleep();
    }
}
