' Transfers library profile files in a single call that takes no arguments and returns nothing.
Namespace YukonAdapters
  Public Interface IYukonFileTransmitter

    Sub TransferLibraryProfileFiles()

  End Interface
End Namespace
