' Contract for swapping the active usage tracker and opt-out checker; it is disposable.
Namespace Contract
    Public Interface IControlTheTracker
        Inherits IDisposable
        Property Current As ITrackUsage
        Property OptOutChecker As IHandleTheOptOut
    End Interface
End Namespace
