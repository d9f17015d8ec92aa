' Fulfils the tracking contract without sending anything: each call becomes a trace message in a
' shared logger, and IsInitialized is always True. StopTracking still raises TrackingStopping
' before its trace line, so a feature tracker obtained from FeatureTracker reports its features as
' "Track Event: Feature...." trace messages. Disposing releases that feature tracker and so
' unhooks it from the event.
Imports System.Globalization
Imports Obdedex.BuildingBlocks.Tracking.Contract

Public Class NullTracker
    Implements ITrackUsage

#Region "dispose"
#Region "disposing"
    Private _isDisposed As Boolean
    Private _featureTracker As FeatureTracker

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If _isDisposed = False Then
            If disposing Then
                If _featureTracker IsNot Nothing Then
                    _featureTracker.Dispose()
                End If
            End If
        End If
        ' The flag is set even when called with disposing False, so a later Dispose call does
        ' nothing.
        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

#Region "Logging"
    ''' <summary>
    ''' The logger is shared, so every NullTracker instance writes through the same one.
    ''' </summary>
    Friend Shared ReadOnly Log As New LogWrapper.Logger
#End Region
    Public Event TrackingStopping As EventHandler Implements ITrackUsage.TrackingStopping

    Public ReadOnly Property IsInitialized As Boolean Implements ITrackUsage.IsInitialized
        Get
            Return True
        End Get
    End Property

    Public Sub Flush() Implements ITrackUsage.Flush
        Log.Trace("Flush")
    End Sub

    Public Sub StartTracking() Implements ITrackUsage.StartTracking
        Log.Trace("Start Tracking")
    End Sub

    Public Sub StopTracking() Implements ITrackUsage.StopTracking
        RaiseEvent TrackingStopping(Me, New EventArgs())
        Log.Trace("Stop Tracking")
    End Sub

    Public Sub TrackEvent(ByVal category As String, ByVal name As String) Implements ITrackUserInteractions.TrackEvent
        ' Unlike the console tracker, the parts are joined with dots, so ("view", "Main") gives
        ' "Track Event: view.Main".
        Log.Trace(String.Format(CultureInfo.InvariantCulture, "Track Event: {0}.{1}", category, name))
    End Sub

    Public Sub TrackEvent(ByVal category As String, ByVal name As String, ByVal action As String) Implements ITrackUserInteractions.TrackEvent
        Log.Trace(String.Format(CultureInfo.InvariantCulture, "Track Event: {0}.{1}.{2}", category, name, action))
    End Sub

    Public Sub TrackEvent(ByVal category As String, ByVal name As String, ByVal action As String, ByVal value As Double) Implements ITrackUserInteractions.TrackEvent
        ' The value follows a colon and uses the invariant culture, for example "Track Event:
        ' ui.save.click: 2.5".
        Log.Trace(String.Format(CultureInfo.InvariantCulture, "Track Event: {0}.{1}.{2}: {3}", category, name, action, value))
    End Sub

    Public Sub TrackLicenseData(ByVal licenseType As LicenseType) Implements ITrackMetadata.TrackLicenseData
        Log.Trace(String.Format(CultureInfo.InvariantCulture, "Track License: {0}", licenseType))
    End Sub

    Public Sub TrackView(ByVal name As String) Implements ITrackUsage.TrackView
        ' Views go straight to the log instead of passing through TrackEvent.
        Log.Trace(String.Format(CultureInfo.InvariantCulture, "Track View: {0}", name))
    End Sub

    Public Function FeatureTracker() As ITrackFeatures Implements IHaveAFeatureTracker.FeatureTracker
        ' Created once on first request; later calls return the same instance.
        If _featureTracker Is Nothing Then
            _featureTracker = New FeatureTracker(Me)
        End If

        Return _featureTracker
    End Function
End Class
