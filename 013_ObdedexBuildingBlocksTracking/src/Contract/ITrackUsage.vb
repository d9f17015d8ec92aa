' Main tracker contract: it combines feature, metadata and event tracking with an initialization
' flag and flushing.
Namespace Contract

    Public Interface ITrackUsage
        Inherits IHaveAFeatureTracker, ITrackMetadata, ITrackApplicationAndUserEvents, IDisposable
        ReadOnly Property IsInitialized As Boolean
        Sub Flush()
    End Interface
End Namespace
