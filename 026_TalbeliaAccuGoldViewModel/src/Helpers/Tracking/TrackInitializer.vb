' Sets up usage tracking around one ITrackUsage instance, by default the regulator's current
' tracker. Callers can run a one-off spreadsheet application scan, register the fixed list of
' feature names, and start a measuring tracker wired to the default messenger. Dispose then
' releases the tracker, and the measuring tracker too if it was started.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Tracking
Imports Obdedex.BuildingBlocks.Tracking.Contract

Namespace Helpers.Tracking
    Public Class TrackInitializer
        Implements IDisposable

        Private ReadOnly _tracker As ITrackUsage

        Private _measuringTracker As MeasuringTracker

        Public Sub New()
            Me.New(TrackRegulator.CurrentTracker)
        End Sub

        Public Sub New(tracker As ITrackUsage)
            ' From here on this instance owns the tracker, and Dispose disposes it even when it
            ' came from the regulator's current tracker.
            _tracker = tracker
        End Sub

        Public Sub TrackSpreadsheetApplications()
            ' A new spreadsheet tracker is made on each call and not kept, and its synchronous
            ' scan method is the one called.
            Dim spreadsheetTracker = New SpreadsheetVersionTracker(_tracker)
            spreadsheetTracker.TrackInstalledSpreadsheetApplications()
        End Sub

        Public Sub InitializeFeatureTracking()
            Dim featureTracker = _tracker.FeatureTracker()

            ' Features are registered as category and name pairs. The same name, such as
            ' DragAndDrop or Copy, may appear under several categories.
            featureTracker.RegisterFeature("List", "ExportToExcel")
            featureTracker.RegisterFeature("List", "Copy")
            featureTracker.RegisterFeature("List", "DragAndDrop")
            featureTracker.RegisterFeature("ConnectionRequest", "USB")
            featureTracker.RegisterFeature("ConnectionRequest", "WiFi")
            featureTracker.RegisterFeature("ConnectionRequest", "IP")
            featureTracker.RegisterFeature("MeasurementMatrix", "DragAndDrop")
            featureTracker.RegisterFeature("MeasurementMatrix", "Copy")
            featureTracker.RegisterFeature("Comment", "Changed")
            featureTracker.RegisterFeature("MainWindow", "CompanionMode")
            featureTracker.RegisterFeature("MainWindow", "AppStarted")
        End Sub

        Public Sub InitializeMeasuringTracker()
            _measuringTracker = New MeasuringTracker(Messenger.Default, _tracker)
            _measuringTracker.InitializeFeatureTracking()
        End Sub

#Region "IDisposable Support"

        ' To detect redundant calls
        Private _disposedValue As Boolean

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _disposedValue Then
                If disposing Then
                    _tracker.Dispose()

                    ' This field is set only by InitializeMeasuringTracker, so it can still be
                    ' Nothing here.
                    If _measuringTracker IsNot Nothing Then
                        _measuringTracker.Dispose()
                    End If
                End If
            End If

            _disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region
    End Class
End Namespace
