' Writes each tracking call as one text line to a writer, which defaults to the console.
' Formatting uses the invariant culture, so numbers read the same on every machine. StopTracking
' first raises TrackingStopping, which lets a feature tracker obtained through FeatureTracker
' write its summary events through this same object, and only then writes "StopTracking".
' Disposing releases that feature tracker, which unhooks it from the event.
Imports Obdedex.BuildingBlocks.Tracking.Contract
Imports System.Globalization
Imports System.IO
Imports System.Text

Public Class ConsoleTracker
    Implements ITrackUsage

    Public Sub New()
        MyClass.New(Console.Out)
    End Sub

    Public Sub New(ByVal [out] As TextWriter)
        _out = [out]
    End Sub

    ''' <summary>
    ''' Output collects in the given builder instead of going to a stream, and the writer formats
    ''' with the invariant culture.
    ''' </summary>
    Friend Sub New(ByVal [out] As StringBuilder)
        MyClass.New(New StringWriter([out], CultureInfo.InvariantCulture))
    End Sub

    Public ReadOnly Property IsInitialized As Boolean Implements ITrackUsage.IsInitialized
        Get
            Return True
        End Get
    End Property

    Public Sub Flush() Implements ITrackUsage.Flush
        _out.Flush()
    End Sub

    Public Sub StartTracking() Implements ITrackUsage.StartTracking
        _out.WriteLine("StartTracking")
    End Sub

    Public Sub StopTracking() Implements ITrackUsage.StopTracking
        ' Raised before the "StopTracking" line, so feature lines such as "Feature_Edit.Copy.used"
        ' appear above it.
        RaiseEvent TrackingStopping(Me, New EventArgs())
        _out.WriteLine("StopTracking")
    End Sub

    Public Sub TrackEvent(ByVal category As String, ByVal name As String) Implements ITrackUserInteractions.TrackEvent
        _out.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0}_{1}", category, name))
    End Sub

    Public Sub TrackEvent(ByVal category As String, ByVal name As String, ByVal action As String) Implements ITrackUserInteractions.TrackEvent
        _out.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0}_{1}_{2}", category, name, action))
    End Sub

    Public Sub TrackEvent(ByVal category As String, ByVal name As String, ByVal action As String, ByVal value As Double) Implements ITrackUserInteractions.TrackEvent
        ' With value 2.5 this writes "ui_save_click_2.5"; the invariant culture keeps the dot as
        ' the decimal separator.
        _out.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0}_{1}_{2}_{3}", category, name, action, value))
    End Sub

    Public Sub TrackLicenseData(ByVal licenseType As LicenseType) Implements ITrackMetadata.TrackLicenseData
        _out.WriteLine(String.Format(CultureInfo.InvariantCulture, "License: {0}", licenseType))
    End Sub

    Public Sub TrackView(ByVal name As String) Implements ITrackUsage.TrackView
        ' Views reuse the two-part event, so TrackView("Main") writes "view_Main".
        TrackEvent("view", name)
    End Sub

    Public Function FeatureTracker() As ITrackFeatures Implements IHaveAFeatureTracker.FeatureTracker
        ' Created on first request and reused afterwards, so only one feature tracker listens to
        ' this tracker's stop event.
        If _featureTracker Is Nothing Then
            _featureTracker = New FeatureTracker(Me)
        End If

        Return _featureTracker
    End Function

    Public Event TrackingStopping As EventHandler Implements ITrackUsage.TrackingStopping
    Private _out As TextWriter
    Private _featureTracker As FeatureTracker

#Region "Dispose"

    Private _isDisposed As Boolean

    ''' <summary>
    ''' Only the feature tracker is released; the writer passed to the constructor is left open.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If _isDisposed = False Then
            If disposing Then
                If _featureTracker IsNot Nothing Then
                    _featureTracker.Dispose()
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
