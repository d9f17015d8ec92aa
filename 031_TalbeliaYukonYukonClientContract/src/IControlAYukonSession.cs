#region using

using System.Diagnostics.CodeAnalysis;

#endregion

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Interface to start and stop session from outside.
    /// </summary>
    public interface IControlAYukonSession
    {
        /// <summary>
        /// Start the session.
        /// Current settings are requested from <see cref="IReportYukonSettings"/>.
        /// </summary>
        void Start();

        /// <summary>
        /// Stop the session.
        /// </summary>
        [SuppressMessage("Microsoft.Naming", "CA1716:IdentifiersShouldNotMatchKeywords", MessageId = "Stop")]
        void Stop();
    }
}
