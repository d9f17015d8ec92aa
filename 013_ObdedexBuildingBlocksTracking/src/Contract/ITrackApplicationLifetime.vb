' Contract to start and stop tracking, with an event announcing that tracking is stopping.
Namespace Contract
    Public Interface ITrackApplicationLifetime
        Event TrackingStopping As EventHandler
        Sub StartTracking()
        Sub StopTracking()
    End Interface
End Namespace
