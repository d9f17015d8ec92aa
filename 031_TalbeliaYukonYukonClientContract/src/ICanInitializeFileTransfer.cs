/*
 * Contract for starting a file transfer from parameters, with an event reporting initialization.
 */
using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    public interface ICanInitializeFileTransfer
    {
        event EventHandler<YukonDataEventArgs> FileTransferInitialized;

        void InitializeFileTransfer(YukonDataDictionary parameters);
    }
}
