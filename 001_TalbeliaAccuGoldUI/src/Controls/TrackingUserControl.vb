Imports System.Windows.Controls

Namespace Controls
    ''' <summary>
    ''' Handles usage of <see cref="UserControl"/> and tracks the visibility change as view
    ''' </summary>
    Public Class TrackingUserControl
        Inherits UserControl
        ''' <summary>
        ''' Created during construction, so every show of the control is reported under its runtime
        ''' type name.
        ''' </summary>
        Private _controlTracker As New ControlTracker(Me)
    End Class
End Namespace
