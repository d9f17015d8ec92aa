namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Interface for all objects that can be reset.
    /// </summary>
    // ReSharper disable once InconsistentNaming
    public interface ICanBeReset
    {
        /// <summary>
        /// Puts the object back into its initial condition.
        /// </summary>
        void Reset();
    }
}
