' Wraps a Yukon session controller, a measurement recorder and a settings setter, so callers can
' start and stop sessions and recordings through one object. Before each recording starts, it
' sends a setting that turns raw replay off. The recorder's three events are re-raised with this
' object as sender, so listeners only subscribe here. Dispose detaches those handlers again.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters
''' <summary>
'''     Provide Start, Stop, StartRecording and StopRecording
'''     and disable raw reply mode for AccuGold
'''     before start recording.
''' </summary>
Public Class RawReplayModeDisabledYukonClientDecorator
    Implements IRawReplayModeYukonClientDecorator

    ''' <summary>
    ''' The logger is shared by all instances and named after the class's full name. The methods use
    ''' it only for Trace enter and exit messages.
    ''' </summary>
    Private Shared ReadOnly _log As Logger = New Logger(GetType(RawReplayModeDisabledYukonClientDecorator).FullName)
    Private ReadOnly _sessionController As IControlAYukonSessionWithActionAfterStart
    Private ReadOnly _measurementRecorder As IRecordMeasurements
    Private ReadOnly _settingsSetter As ICanSetYukonSettings
    Private _disposedValue As Boolean 'Birden fazla dispose çağırılmasını engeller.

    Public Event NewExposureStarted As EventHandler(Of YukonDataEventArgs) Implements IRawReplayModeYukonClientDecorator.NewExposureStarted
    Public Event RealTimeValuesUpdated As EventHandler(Of YukonDataEventArgs) Implements IRawReplayModeYukonClientDecorator.RealTimeValuesUpdated
    Public Event FinishedMeasurement As EventHandler(Of YukonDataEventArgs) Implements IRawReplayModeYukonClientDecorator.FinishedMeasurement

    Sub New(sessionController As IControlAYukonSessionWithActionAfterStart,
            measurementRecorder As IRecordMeasurements,
            settingsSetter As ICanSetYukonSettings)

        _sessionController = sessionController
        _measurementRecorder = measurementRecorder
        _settingsSetter = settingsSetter

        ' Subscribing in the constructor ties the recorder to this object. Dispose(True) removes
        ' the same three handlers, releasing the recorder's references to this decorator.
        AddHandler _measurementRecorder.NewExposureStarted, AddressOf OnNewExposureStarted
        AddHandler _measurementRecorder.FinishedMeasurement, AddressOf OnFinishedMeasurement
        AddHandler _measurementRecorder.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdate
    End Sub

    Private Sub OnRealTimeValuesUpdate(sender As Object, e As YukonDataEventArgs)
        ' Re-raised with Me as sender, so listeners see the decorator instead of the recorder. The
        ' event args pass through unchanged.
        RaiseEvent RealTimeValuesUpdated(Me, e)
    End Sub

    Private Sub OnFinishedMeasurement(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FinishedMeasurement(Me, e)
    End Sub

    Private Sub OnNewExposureStarted(sender As Object, e As YukonDataEventArgs)
        RaiseEvent NewExposureStarted(Me, e)
    End Sub

    Public Sub Start(action As Action) Implements IRawReplayModeYukonClientDecorator.Start

        _log.Trace("Enter")
        ' The controller gets a wrapper callback rather than the caller's action. When the
        ' callback runs is up to the controller.
        _sessionController.Start(Sub()
                                     _log.Trace("Enter StartCallback")

                                     ' Callers may pass Nothing; the callback then only writes its
                                     ' trace lines.
                                     action?.Invoke()

                                     _log.Trace("Exit StartCallback")
                                 End Sub)
        _log.Trace("Exit")
    End Sub

    Private Sub DisableRawReplayMode()
        _log.Trace("Enter")
        ' A new converter is created on each call. The resulting dictionary holds only the
        ' RawReplayIsEnabled item, set to False.
        Dim converter As IYukonSettingsConverterToTalbeliaSettings = New YukonSettingsConverter()
        Dim setRawReplayModeToDisabled As YukonDataDictionary =
            converter.Convert(ItemTypes.RawReplayIsEnabled, New ValueOfBoolean(False))

        _settingsSetter.SetSettings(setRawReplayModeToDisabled)
        _log.Trace("Exit")
    End Sub

    Public Sub [Stop]() Implements IRawReplayModeYukonClientDecorator.Stop
        _log.Trace("Enter")
        ' Stop only affects the session. An active recording needs its own StopRecording call.
        _sessionController.Stop()
        _log.Trace("Exit")
    End Sub

    Public Sub StartRecording() Implements IRawReplayModeYukonClientDecorator.StartRecording
        _log.Trace("Enter")
        ' The replay-disabled setting is sent before recording begins. If SetSettings throws,
        ' StartRecording is never reached.
        DisableRawReplayMode()
        _measurementRecorder.StartRecording()
        _log.Trace("Exit")
    End Sub

    Public Sub StopRecording() Implements IRawReplayModeYukonClientDecorator.StopRecording
        _log.Trace("Enter")
        _measurementRecorder.StopRecording()
        _log.Trace("Exit")
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' A second Dispose call finds the flag set and does nothing.
        If Not Me._disposedValue Then
            ' The handlers are removed only when disposing is True. A call with False only sets
            ' the flag.
            If disposing Then
                RemoveHandler _measurementRecorder.NewExposureStarted, AddressOf OnNewExposureStarted
                RemoveHandler _measurementRecorder.FinishedMeasurement, AddressOf OnFinishedMeasurement
                RemoveHandler _measurementRecorder.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdate
            End If

            Me._disposedValue = True
        End If
    End Sub

    ' Bu kod, dispose metodunu düzgün uygulamak için Visual Basic tarafından eklendi.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Bu kodu değiştirmeyin. Yukarıdaki "Dispose(disposing As Boolean)" metoduna temizleme kodunu yerleştirin
        Dispose(disposing:=True)
        ' Cleanup has already run, so finalization of this object is suppressed.
        GC.SuppressFinalize(Me)
    End Sub
End Class
End Namespace
