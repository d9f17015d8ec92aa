namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Interface for all objects that can be canceled.
    /// </summary>
    public interface ICanBeCanceled
    {
        /// <summary>
        /// Stops work that is still in progress.
        /// </summary>
        void Cancel();
    }
}
