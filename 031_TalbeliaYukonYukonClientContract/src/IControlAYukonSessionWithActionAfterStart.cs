using System;
using System.Diagnostics.CodeAnalysis;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Session control in which Start also takes an action to run when the session is up.
    /// </summary>
    public interface IControlAYukonSessionWithActionAfterStart
    {
        /// <summary>
        /// Start the session. Executes the passed action after the state is available.
        /// </summary>
        /// <param name="action">Action to be executed after entering working state. First action to be executed after a session start.</param>
        void Start(Action action);

        /// <summary>
        /// Stop the session.
        /// </summary>
        [SuppressMessage("Microsoft.Naming", "CA1716:IdentifiersShouldNotMatchKeywords", MessageId = "Stop")]
        void Stop();
    }
}
