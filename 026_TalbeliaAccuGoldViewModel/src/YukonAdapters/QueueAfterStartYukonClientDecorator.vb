' Puts a session controller and a measurement recorder behind one object. Start and Stop go to the
' controller, and StartRecording and StopRecording go to the recorder. The recorder's three events
' are raised again with this object as sender. Start gives the controller a callback that only
' writes trace lines. The handlers are attached in the constructor and removed in Dispose, so the
' recorder keeps a reference to this object until it is disposed.
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts


Namespace YukonAdapters
Public Class QueueAfterStartYukonClientDecorator
    Implements IControlAYukonSession
    Implements IRecordMeasurements
    Implements IDisposable

    Private Shared ReadOnly _log As New Logger(GetType(QueueAfterStartYukonClientDecorator).FullName)
    Private ReadOnly _sessionController As IControlAYukonSessionWithActionAfterStart
    Private ReadOnly _measurementRecorder As IRecordMeasurements

    ''' <summary>
    ''' These events are raised again with Me as sender, so listeners see this object and not the
    ''' inner recorder.
    ''' </summary>
    Public Event NewExposureStarted As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.NewExposureStarted
    Public Event RealTimeValuesUpdated As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.RealTimeValuesUpdated
    Public Event FinishedMeasurement As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.FinishedMeasurement

    Public Sub New(ByVal sessionController As IControlAYukonSessionWithActionAfterStart,
                   ByVal measurementRecorder As IRecordMeasurements)
        _sessionController = sessionController
        _measurementRecorder = measurementRecorder
        ' While subscribed, the recorder holds delegates to this object. Dispose must undo these
        ' three subscriptions, with the same handlers.
        AddHandler _measurementRecorder.NewExposureStarted, AddressOf OnNewExposureStarted
        AddHandler _measurementRecorder.FinishedMeasurement, AddressOf OnFinishedMeasurement
        AddHandler _measurementRecorder.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdate
    End Sub

    Private Sub OnRealTimeValuesUpdate(sender As Object, e As YukonDataEventArgs)
        RaiseEvent RealTimeValuesUpdated(Me, e)
    End Sub

    Private Sub OnFinishedMeasurement(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FinishedMeasurement(Me, e)
    End Sub

    Private Sub OnNewExposureStarted(sender As Object, e As YukonDataEventArgs)
        RaiseEvent NewExposureStarted(Me, e)
    End Sub

    Public Sub Start() Implements IControlAYukonSession.Start
        _log.Trace("Enter")
        ' The controller asks for an action to run after start. The one passed here only traces,
        ' so no extra work is queued after the session starts.
        _sessionController.Start(Sub()
                                     _log.Trace("Enter StartCallback")
                                     _log.Trace("Exit StartCallback")
                                 End Sub)
        _log.Trace("Exit")
    End Sub

    Public Sub [Stop]() Implements IControlAYukonSession.Stop
        _log.Trace("Enter")
        _sessionController.Stop()
        _log.Trace("Exit")
    End Sub

    Public Sub StartRecording() Implements IRecordMeasurements.StartRecording
        _log.Trace("Enter")
        _measurementRecorder.StartRecording()
        _log.Trace("Exit")
    End Sub

    Public Sub StopRecording() Implements IRecordMeasurements.StopRecording
        _log.Trace("Enter")
        _measurementRecorder.StopRecording()
        _log.Trace("Exit")
    End Sub

#Region "Dispose"

    Private _disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Handlers are removed only on the disposing path. _disposedValue turns a second call into a
    ''' no-op, so removing handlers twice is never tried.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            If disposing Then
                RemoveHandler _measurementRecorder.NewExposureStarted, AddressOf OnNewExposureStarted
                RemoveHandler _measurementRecorder.FinishedMeasurement, AddressOf OnFinishedMeasurement
                RemoveHandler _measurementRecorder.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdate
            End If

            _disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
