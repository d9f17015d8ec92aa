' Reports a view to the usage tracker each time the watched element becomes visible. It uses the
' element's runtime type name, so subclasses are reported under their own names.
Imports System.Windows
Imports Obdedex.BuildingBlocks.Tracking
Imports Obdedex.BuildingBlocks.Tracking.Contract

Namespace Controls
    ''' <summary>
    ''' Class to track control usages
    ''' </summary>
    Friend Class ControlTracker
        Private ReadOnly _parent As UIElement
        Private ReadOnly _tracker As ITrackUsage

        Public Sub New(parent As UIElement)
            ' Uses whichever tracker TrackRegulator.CurrentTracker returns at construction time.
            Me.New(TrackRegulator.CurrentTracker, parent)
        End Sub

        Public Sub New(tracker As ITrackUsage, parent As UIElement)
            _tracker = tracker
            _parent = parent
            AddHandler parent.IsVisibleChanged, AddressOf OnVisibilityChanged
        End Sub

        Private Sub OnVisibilityChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
            If e.NewValue = True Then
                _tracker.TrackView(_parent.GetType().Name)
            End If
        End Sub
    End Class
End Namespace
