/*
 * Contract for transferring a file from parameters, with an event reporting completion.
 */
using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    public interface ICanTransferAFile
    {
        event EventHandler<YukonDataEventArgs> FileTransferred;

        void TransferFile(YukonDataDictionary parameters);
    }
}
