' Disposable contract for registering features by category and name, then marking them as used.
Namespace Contract
    Public Interface ITrackFeatures
        Inherits IDisposable
        Sub RegisterFeature(category As String, name As String)
        Sub SetFeatureUsed(category As String, name As String)
    End Interface
End Namespace
