' Partial contract that decides whether recording starts right after connecting.
Namespace YukonAdapters
  Partial Public Interface IAutoQuickStartDecider

    Function ShouldStartRecordingAfterConnect() As Boolean

  End Interface
End Namespace
