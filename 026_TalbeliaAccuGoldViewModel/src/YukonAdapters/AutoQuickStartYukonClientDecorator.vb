' Wraps a Yukon session controller and a measurement recorder behind one object. Start begins the
' session, hands the caller's action on as the after-start callback, then asks the decider whether
' to begin recording at once. Both that automatic start and outside calls to StartRecording first
' push the two quick-start settings to the settings setter, and only then start the inner
' recorder. The three recorder events are subscribed in the constructor and re-raised with this
' object as sender; Dispose removes those subscriptions.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.IO.Abstractions
Imports Obdedex.LogWrapper
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace YukonAdapters
    ''' <summary>
    ''' Decorator Pattern: Provides a functionality to the client to automatically start recording after connection based on different rules.
    ''' It plugs in between between the client and a YukonSessionController.
    ''' Its purpose is to decouple non-mandadory functionality like AutoQuickStart from the Talbelia.Yukon.
    ''' </summary>
    Public Class AutoQuickStartYukonClientDecorator
        Implements IMeasurementStartYukonClientDecorator

        Private Shared ReadOnly _log As Logger = New Logger(GetType(AutoQuickStartYukonClientDecorator).FullName)
        Private ReadOnly _sessionController As IControlAYukonSessionWithActionAfterStart
        Private ReadOnly _measurementRecorder As IRecordMeasurements
        Private ReadOnly _autoQuickStartDecider As IAutoQuickStartDecider
        Private ReadOnly _settingsSetter As ICanSetYukonSettings
        Private ReadOnly _settingsWrapper As SettingsWrapper
        ''' <summary>
        ''' Set on the first Dispose, so repeated calls skip unsubscribing.
        ''' </summary>
        Private _disposedValue As Boolean

        ''' <inheritdoc />
        Public Event NewExposureStarted As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.NewExposureStarted

        ''' <inheritdoc />
        Public Event RealTimeValuesUpdated As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.RealTimeValuesUpdated

        ''' <inheritdoc />
        Public Event FinishedMeasurement As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.FinishedMeasurement

        Public Sub New(sessionController As IControlAYukonSessionWithActionAfterStart,
                       measurementRecorder As IRecordMeasurements,
                       autoQuickStartDecider As IAutoQuickStartDecider,
                       settingsSetter As ICanSetYukonSettings,
                       settingsWrapper As SettingsWrapper)
            _sessionController = sessionController
            _measurementRecorder = measurementRecorder
            _autoQuickStartDecider = autoQuickStartDecider
            _settingsSetter = settingsSetter
            _settingsWrapper = settingsWrapper
            ' From construction until Dispose, recorder events are relayed, and listeners receive
            ' the decorator rather than the inner recorder as sender.
            AddHandler _measurementRecorder.NewExposureStarted, AddressOf OnNewExposureStarted
            AddHandler _measurementRecorder.FinishedMeasurement, AddressOf OnFinishedMeasurement
            AddHandler _measurementRecorder.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdate
        End Sub

        ''' <summary>
        ''' shortly delegates the event to the listners
        ''' </summary>
        Private Sub OnRealTimeValuesUpdate(sender As Object, e As YukonDataEventArgs)
            RaiseEvent RealTimeValuesUpdated(Me, e)
        End Sub

        ''' <summary>
        ''' shortly delegates the event to the listners
        ''' </summary>
        Private Sub OnFinishedMeasurement(sender As Object, e As YukonDataEventArgs)
            RaiseEvent FinishedMeasurement(Me, e)
        End Sub

        ''' <summary>
        ''' shortly delegates the event to the listners
        ''' </summary>
        Private Sub OnNewExposureStarted(sender As Object, e As YukonDataEventArgs)
            RaiseEvent NewExposureStarted(Me, e)
        End Sub

        Public Sub Start(action As Action) Implements IMeasurementStartYukonClientDecorator.Start
            _log.Trace("Enter")
            ' The caller's action is wrapped only to add trace logging; the null-conditional call
            ' lets Start be given Nothing.
            _sessionController.Start(Sub()
                                         _log.Trace("Enter StartCallback")
                                         action?.Invoke()
                                         _log.Trace("Exit StartCallback")
                                     End Sub)
            ' The decision runs after _sessionController.Start has returned. With a decider from
            ' GetFailing this branch always logs the skip, and recording must then be started
            ' through StartRecording.
            If (_autoQuickStartDecider.ShouldStartRecordingAfterConnect()) Then
                _log.Info("Performing auto quick start")
                StartRecording()
            Else
                _log.Warn("Skipping auto quick start")
            End If

            _log.Trace("Exit")
        End Sub

        Public Sub [Stop]() Implements IMeasurementStartYukonClientDecorator.Stop
            _log.Trace("Enter")

            ' StopRecording is not called here; ending a recording is a separate call.
            _sessionController.Stop()

            _log.Trace("Exit")
        End Sub

        Public Sub StartRecording() Implements IRecordMeasurements.StartRecording
            _log.Trace("Enter")
            ' Settings are written first so the recorder begins with the current quick-start
            ' choices from the settings wrapper.
            SetAutoQuickStartSettings()
            _measurementRecorder.StartRecording()
            _log.Trace("Exit")
        End Sub

        Private Sub SetAutoQuickStartSettings()
            _log.Trace("Enter")
            ' Each Convert call yields a dictionary for one item type, and only its first key and
            ' value are copied. The dictionary sent to SetSettings therefore carries the two
            ' quick-start flags. Enumerable.First throws InvalidOperationException if a conversion
            ' returns an empty dictionary.
            Dim converter As New YukonSettingsConverter
            Dim settings As New YukonDataDictionary

            Dim dapSetting As YukonDataDictionary = converter.Convert(ItemTypes.UseDapAsIcForQuickStart, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(_settingsWrapper.UseDapAsIcForQuickStart))
            Dim dlpSetting As YukonDataDictionary = converter.Convert(ItemTypes.UseDlpAsIcForQuickStart, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(_settingsWrapper.UseDlpAsIcForQuickStart))
            settings.Add(dapSetting.Keys.First, dapSetting.Values.First)
            settings.Add(dlpSetting.Keys.First, dlpSetting.Values.First)
            _settingsSetter.SetSettings(settings)
            _log.Trace("Exit")
        End Sub

        Public Sub StopRecording() Implements IRecordMeasurements.StopRecording
            _log.Trace("Enter")
            ' Forwards straight to the inner recorder with no settings step, unlike
            ' StartRecording.
            _measurementRecorder.StopRecording()
            _log.Trace("Exit")
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _disposedValue Then
                ' When disposing is False, nothing is unsubscribed and only the flag is set.
                If disposing Then
                    RemoveHandler _measurementRecorder.NewExposureStarted, AddressOf OnNewExposureStarted
                    RemoveHandler _measurementRecorder.FinishedMeasurement, AddressOf OnFinishedMeasurement
                    RemoveHandler _measurementRecorder.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdate
                End If

                _disposedValue = True
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
            Dispose(disposing:=True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
