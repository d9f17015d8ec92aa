/*
 * Contract for aborting a file transfer, with an event carrying result data.
 */
using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    public interface ICanAbortFileTransfer
    {
        event EventHandler<YukonDataEventArgs> FileTransferAborted;

        void AbortFileTransfer();
    }
}
