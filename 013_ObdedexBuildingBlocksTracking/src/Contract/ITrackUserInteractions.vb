Namespace Contract
    Public Interface ITrackUserInteractions
        ''' <summary>
        ''' Track a custom app view. This operation overrides the automatic App View tracking from
        ''' windows frame.
        ''' </summary>
        ''' <param name="name">The name of the view</param>
        Sub TrackView(name As String)

        ''' <summary>
        ''' Track an custom event.
        ''' </summary>
        ''' <param name="category">The event category</param>
        ''' <param name="name">The event name</param>
        Sub TrackEvent(category As String, name As String)

        ''' <summary>
        ''' Track an custom event.
        ''' </summary>
        ''' <param name="category">The event category</param>
        ''' <param name="name">The event name</param>
        ''' <param name="action">The event action</param>
        Sub TrackEvent(category As String, name As String, action As String)

        ''' <summary>
        ''' Track an custom event.
        ''' </summary>
        ''' <param name="category">The event category</param>
        ''' <param name="name">The event name</param>
        ''' <param name="action">The event action</param>
        ''' <param name="value">The event value</param>
        Sub TrackEvent(category As String, name As String, action As String, value As Double)
    End Interface
End Namespace
