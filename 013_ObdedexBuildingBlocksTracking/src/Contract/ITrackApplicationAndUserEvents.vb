Namespace Contract
    ''' <summary>
    ''' What a feature tracker needs of a tracker: the stopping event and the custom events.
    ''' </summary>
    Public Interface ITrackApplicationAndUserEvents
        Inherits ITrackApplicationLifetime, ITrackUserInteractions
    End Interface
End Namespace
