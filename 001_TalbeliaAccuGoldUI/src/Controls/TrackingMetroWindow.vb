Imports MahApps.Metro.Controls

Namespace Controls

    ''' <summary>
    ''' Handles usage of <see cref="MetroWindow"/> and tracks the visibility change as view
    ''' </summary>
    <CLSCompliant(False)>
    Public Class TrackingMetroWindow
        Inherits MetroWindow
        ''' <summary>
        ''' Created during construction, so every show of the window is reported under its runtime
        ''' type name.
        ''' </summary>
        Private _controlTracker As New ControlTracker(Me)
    End Class
End Namespace
