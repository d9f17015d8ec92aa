' Records which named features were used during a tracking session and reports them when the
' owning tracker stops. Features are first registered as unused and are marked used by later
' calls. On TrackingStopping, each feature is sent to the tracker as a "Feature" event ending in
' "used" or "notUsed", and then the list is emptied. One lock object guards the dictionary across
' registration, marking and the stop handler.
Imports Obdedex.BuildingBlocks.Tracking.Contract
Imports System.Runtime.CompilerServices

Public Class FeatureTracker
    Implements ITrackFeatures

#Region "Stores registered features"
    Private Const Seperator As String = "."
    Private Const used As String = "used"
    Private Const notUsed As String = "notUsed"
    Private ReadOnly Log As New LogWrapper.Logger
    Private _features As New Dictionary(Of String, Boolean)
    Private _isDisposed As Boolean

    Public Sub RegisterFeature(ByVal category As String, ByVal name As String) Implements ITrackFeatures.RegisterFeature
        SyncLock [lock]
            ' Keys join category and name with a dot, so ("Edit", "Copy") becomes "Edit.Copy";
            ' ("a.b", "c") and ("a", "b.c") both give "a.b.c" and so count as one feature.
            Dim key As String = BuildKey(category, name)
            If _features.ContainsKey(key) = False Then
                _features.Add(key, False)
            Else
                ' A repeated registration keeps the existing used flag instead of resetting it.
                Log.Warn("A feature was tried to register several times: {0}", key)
            End If
        End SyncLock
    End Sub

    Private Shared Function BuildKey(ByVal category As String, ByVal name As String) As String
        Return category & Seperator & name
    End Function

    Public Sub SetFeatureUsed(ByVal category As String, ByVal name As String) Implements ITrackFeatures.SetFeatureUsed
        SyncLock [lock]
            Dim key As String = BuildKey(category, name)
            If _features.ContainsKey(key) = True Then
                _features(key) = True
            Else
                ' Use of an unregistered feature is logged and dropped, so it never appears in the
                ' stop report.
                Log.Error("Feature was used, but not registered before (not tracked): {0}", key)
            End If
        End SyncLock
    End Sub

    Private ReadOnly _tracker As ITrackApplicationAndUserEvents
#End Region

#Region "connect to _tracker"
    Private [lock] As New Object

    Public Sub New(ByVal tracker As ITrackApplicationAndUserEvents)
        If tracker Is Nothing Then
            Throw New ArgumentNullException("tracker")
        End If

        _tracker = tracker
        AddHandler _tracker.TrackingStopping, AddressOf OnTrackingStopping
    End Sub
#End Region

#Region "create tracking events"
    Private Sub OnTrackingStopping(ByVal sender As Object, ByVal e As EventArgs)
        SyncLock [lock]
            For Each feature As KeyValuePair(Of String, Boolean) In _features
                Dim usedText As String = If(feature.Value, used, notUsed)
                ' A used "Edit.Copy" is sent as TrackEvent("Feature", "Edit.Copy.used").
                _tracker.TrackEvent("Feature", feature.Key & Seperator & usedText)
            Next
            ' Clearing means a second stop reports nothing until features are registered again.
            _features.Clear()
        End SyncLock
    End Sub
#End Region

#Region "Dispose pattern"
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If _isDisposed = False Then
            If disposing Then
                RemoveHandler _tracker.TrackingStopping, AddressOf OnTrackingStopping

                ' Features still held at disposal were never reported by a stop event, which is
                ' why this logs an error.
                If _features.Count > 0 Then
                    Log.Error("There are {0} untracked features.", _features.Count)
                End If
            End If
        End If
        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
