/*
 * Contract for finalizing a file transfer from parameters, with an event reporting completion.
 */
using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    public interface ICanFinalizeFileTransfer
    {
        event EventHandler<YukonDataEventArgs> FileTransferFinalized;

        void FinalizeFileTransfer(YukonDataDictionary parameters);
    }
}
