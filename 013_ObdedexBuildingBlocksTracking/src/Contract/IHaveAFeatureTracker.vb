' Exposes the feature tracker, and ITrackUsage inherits it, so every usage tracker supplies one.
Namespace Contract
    Public Interface IHaveAFeatureTracker
        Function FeatureTracker() As ITrackFeatures
    End Interface
End Namespace
