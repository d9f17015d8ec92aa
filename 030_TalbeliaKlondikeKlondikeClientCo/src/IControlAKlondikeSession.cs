/*
 * Session contract with Start and Stop. The attribute silences the rule that flags Stop as a
 * keyword in some .NET languages.
 */
using System.Diagnostics.CodeAnalysis;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface IControlAKlondikeSession
    {
        void Start();
        [SuppressMessage("Microsoft.Naming", "CA1716:IdentifiersShouldNotMatchKeywords", MessageId = "Stop")]
        void Stop();

    }
}
