' Makes recording run as a raw replay of a file picked elsewhere. StartRecording sends a messenger
' message that carries a callback and then returns. When a recipient calls that callback with a
' raw data file path, the settings setter first gets settings for the replay file, replay enabled
' and reanalyze disabled, and only then does the inner recorder start. Session start and stop go
' to the controller, and the caller's after-start action is passed through. The recorder's events
' are raised again with this object as sender until Dispose detaches them.
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Yukon.YukonClient.Contracts
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Values


Namespace YukonAdapters
Public Class RawReplayModeEnabledYukonClientDecorator
    Implements IRawReplayModeYukonClientDecorator
    Implements IDisposable

    Private Shared ReadOnly _log As New Logger(GetType(RawReplayModeEnabledYukonClientDecorator).FullName)
    Private ReadOnly _sessionController As IControlAYukonSessionWithActionAfterStart
    Private ReadOnly _measurementRecorder As IRecordMeasurements
    Private ReadOnly _settingsSetter As ICanSetYukonSettings
    Private ReadOnly _messenger As IMessenger

    Public Event NewExposureStarted As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.NewExposureStarted
    Public Event RealTimeValuesUpdated As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.RealTimeValuesUpdated
    Public Event FinishedMeasurement As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.FinishedMeasurement

    Public Sub New(ByVal sessionController As IControlAYukonSessionWithActionAfterStart,
                   ByVal measurementRecorder As IRecordMeasurements,
                   ByVal settingsSetter As ICanSetYukonSettings,
                   ByVal messenger As IMessenger)

        _sessionController = sessionController
        _measurementRecorder = measurementRecorder
        _settingsSetter = settingsSetter
        _messenger = messenger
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

    ''' <summary>
    ''' A Nothing action is allowed and skipped. The given action runs inside the controller's
    ''' callback, so it runs only when the controller calls it, not when Start returns.
    ''' </summary>
    Public Sub Start(ByVal action As Action) Implements IControlAYukonSessionWithActionAfterStart.Start
        _log.Trace("Enter")
        _sessionController.Start(Sub()
                                     _log.Trace("Enter StartCallback")

                                     If action IsNot Nothing Then
                                         action()
                                     End If

                                     _log.Trace("Exit StartCallback")
                                 End Sub)
        _log.Trace("Exit")
    End Sub

    ''' <summary>
    ''' Converts three single-setting values into dictionaries and merges them into one. The result
    ''' holds the entries for the replay file path, replay enabled = True and reanalyze enabled =
    ''' False. It is overridable, so a subclass can change which settings go with replay mode.
    ''' </summary>
    Private Protected Overridable Function BuildRawReplayEnabledSettings(rawDataFile As String) As YukonDataDictionary
        Dim yukonSettingsConverter = New YukonSettingsConverter()

        Dim settingsToApply = yukonSettingsConverter.Convert(ItemTypes.RawReplayFile, New ValueOfString(rawDataFile))
        Dim rawReplayEnabledSettings = yukonSettingsConverter.Convert(ItemTypes.RawReplayIsEnabled, New ValueOfBoolean(True))
        Dim reanalyzeSetToFalseSettings = yukonSettingsConverter.Convert(ItemTypes.RawReanalyzeIsEnabled, New ValueOfBoolean(False))
        ' The inner merge joins the replay flag with the file entry, and the outer merge adds the
        ' reanalyze entry. Entries go in that order: flag, file, reanalyze.
        Return MergeYukonDataDictionary(MergeYukonDataDictionary(rawReplayEnabledSettings, settingsToApply), reanalyzeSetToFalseSettings)
    End Function

    ''' <summary>
    ''' Copies the entries of item1 and then item2 into a new dictionary through Add. Neither input
    ''' is changed, and the result is a separate instance.
    ''' </summary>
    Private Protected Shared Function MergeYukonDataDictionary(item1 As YukonDataDictionary, item2 As YukonDataDictionary) As YukonDataDictionary
        Dim settingsToApply = New YukonDataDictionary()
        item1.ToList().ForEach(Sub(x) settingsToApply.Add(x.Key, x.Value))
        item2.ToList().ForEach(Sub(x) settingsToApply.Add(x.Key, x.Value))
        Return settingsToApply
    End Function

    Public Sub [Stop]() Implements IControlAYukonSessionWithActionAfterStart.Stop
        _log.Trace("Enter")
        _sessionController.Stop()
        _log.Trace("Exit")
    End Sub

    Public Sub StartRecording() Implements IRecordMeasurements.StartRecording
        _log.Trace("Enter")
        ' This method never starts the inner recorder itself. Recording starts only if a recipient
        ' of the message calls the callback with a file path, and the callback runs on whatever
        ' thread and at whatever time that recipient chooses.
        _messenger.Send(New SelectAgHostRawReplayDataFileMessage(Sub(rawDataFile As String)
                                                                     _log.Trace("Enter")
                                                                     ' Settings are applied before StartRecording, so the
                                                                     ' recorder starts with replay mode already on.
                                                                     ' Swapping the two calls would start recording
                                                                     ' before the replay file is set.
                                                                     EnableRawReplayMode(rawDataFile)
                                                                     _measurementRecorder.StartRecording()
                                                                     _log.Trace("Exit")
                                                                 End Sub))
        _log.Trace("Exit")
    End Sub

    Private Sub EnableRawReplayMode(rawDataFile As String)
        _log.Trace("Enter")
        Dim settingsToApply = BuildRawReplayEnabledSettings(rawDataFile)
        _settingsSetter.SetSettings(settingsToApply)
        _log.Trace("Exit")
    End Sub

    ''' <summary>
    ''' Stops the inner recorder only. The replay settings applied in StartRecording are left as
    ''' they are.
    ''' </summary>
    Public Sub StopRecording() Implements IRecordMeasurements.StopRecording
        _log.Trace("Enter")
        _measurementRecorder.StopRecording()
        _log.Trace("Exit")
    End Sub

#Region "Dispose"

    Private _disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Works like the other decorator: handlers are removed only when disposing, and later calls do
    ''' nothing.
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
