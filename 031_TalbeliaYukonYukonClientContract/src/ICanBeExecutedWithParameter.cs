namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Interface for all executable objects with an parameter.
    /// </summary>
    // ReSharper disable once InconsistentNaming
    public interface ICanBeExecutedWithParameter<T>
    {
        /// <summary>
        /// Runs the operation using the data passed in.
        /// </summary>
        void Execute(T data);
    }
}
