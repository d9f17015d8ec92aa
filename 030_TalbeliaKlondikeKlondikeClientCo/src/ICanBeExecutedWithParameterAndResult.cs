/*
 * Command contract that maps an input to an output. TInput is contravariant and TOutput covariant,
 * so implementations can be used across compatible types.
 */
using System.Diagnostics.CodeAnalysis;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "I")]
    public interface ICanBeExecutedWithParameterAndResult<in TInput, out TOutput>
    {
        TOutput Execute(TInput data);
    }
}
