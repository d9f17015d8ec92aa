namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Interface for all executable objects.
    /// </summary>
    public interface ICanBeExecuted
    {
        /// <summary>
        /// Runs the operation that the implementing object represents.
        /// </summary>
        void Execute();
    }
}
