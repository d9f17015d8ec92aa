namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Interface for all executable objects with input and output as different types.
    /// </summary>
    // ReSharper disable once InconsistentNaming
    public interface ICanBeExecutedWithParameterAndResult<in TInput, out TOutput>
    {
        /// <summary>
        /// Consumes a TInput and produces a TOutput; the variance allows broader inputs and
        /// narrower outputs.
        /// </summary>
        TOutput Execute(TInput data);
    }
}
