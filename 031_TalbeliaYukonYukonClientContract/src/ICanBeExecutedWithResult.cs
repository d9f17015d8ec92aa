namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Interface for all executable objects with an return value.
    /// </summary>
    // ReSharper disable once InconsistentNaming
    public interface ICanBeExecutedWithResult<T>
    {
        /// <summary>
        /// Runs the operation and returns its result.
        /// </summary>
        T Execute();
    }
}
