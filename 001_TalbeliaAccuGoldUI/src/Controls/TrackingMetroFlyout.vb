Imports MahApps.Metro.Controls

Namespace Controls


    ''' <summary>
    ''' Handles usage of <see cref="Flyout"/> and tracks the visibility change as view
    ''' </summary>
    <CLSCompliant(False)>
    Public Class TrackingMetroFlyout
        Inherits Flyout
        ''' <summary>
        ''' Created during construction, so every visible change of the flyout is reported under its
        ''' runtime type name.
        ''' </summary>
        Private _controlTracker As New ControlTracker(Me)
    End Class
End Namespace
