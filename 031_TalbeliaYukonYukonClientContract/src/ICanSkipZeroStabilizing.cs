namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Interface to skip the waiting for dark current stabilization.
    /// </summary>
    public interface ICanSkipZeroStabilizing
    {
        /// <summary>
        /// Ends the wait for the zero drift to settle instead of letting it run its full time.
        /// </summary>
        void SkipZeroStabilizing();
    }
}
