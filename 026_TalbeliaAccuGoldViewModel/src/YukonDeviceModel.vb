' Builds and tears down the complete client stack for one measuring-device connection, shaped by
' the interface type in the connection settings. Construction picks a serial or TCP transporter
' and builds the raw client from a sequence factory. It then wraps that client in a decorator
' chain whose layers depend on the interface type, and attaches event dispatchers and feature
' adapters either to the raw client or to layers of that chain. Because every adapter needs the
' raw client, and the state and measurement adapters also need the chain, the Init calls run in a
' fixed order. Disposal waits briefly for an offline state, releases outer objects before the ones
' they wrap, and ends with the transporter and a dependency factory reset.
Imports Talbelia.Astatine.Yukon
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

''' <summary>
''' Callers must dispose instances. InternalDispose is the only place that disposes the transporter
''' and resets the dependency factory registrations made in Initialize.
''' </summary>
Public Class YukonDeviceModel
    Implements IDisposable

    ''' <summary>
    ''' One logger is shared by all instances, so log lines prefix GetHashCode() to tell instances
    ''' apart.
    ''' </summary>
    Private Shared ReadOnly _log As New Logger(GetType(YukonDeviceModel).FullName)


    Public Const StandardYukonIP As String = "192.168.100.76" ' IP address of yukon device when running with Wifi
    ''' <summary>
    ''' Default TCP port. GetPortBasedOnConnectionType keeps it for any TCP type that is not API,
    ''' USB, Replay or Reanalyze; among the supported types, that is WifiAccessPoint.
    ''' </summary>
    Private Const TouchGen3TcpPortNumber As Integer = 48879
    ''' <summary>
    ''' Only used in the WifiAccessPoint branch of InitSessionControlAdapter, as the single network
    ''' name given to WifiConnectionInfo.
    ''' </summary>
    Private Const TouchGen3WifiSSID As String = "T3"
    ''' <summary>
    ''' Replaces the default port when InterfaceType is API.
    ''' </summary>
    Private Const LocalMeasurementApiKlondikeTcpPortNumber As Integer = 47806
    ''' <summary>
    ''' Passed to WifiConnectionInfo together with the network name in the WifiAccessPoint branch.
    ''' </summary>
    Private Const StandardYukonWifiPassword As String = "12345678"
    Private ReadOnly _settingsWrapper As SettingsWrapper
    Private ReadOnly _messenger As GalaSoft.MvvmLight.Messaging.IMessenger
    ''' <summary>
    ''' Its InterfaceType decides every branch in the Init methods, so one instance is fixed to one
    ''' connection kind for its whole life.
    ''' </summary>
    Private ReadOnly _yukonConnectionSettings As YukonConnectionSettings

    ''' <summary>
    ''' Chosen in InitYukonClient and disposed last in DisposeYukonClient, through a cast to
    ''' IDisposable.
    ''' </summary>
    Private _yukonTransporter As ITransportCommands
    Private _yukonSequenceFactory As YukonClient.YukonSequenceFactory
    ''' <summary>
    ''' The raw client. Most dispatchers and adapters bind to it directly rather than to a decorator
    ''' in the chain.
    ''' </summary>
    Private _yukonClient As IAmAYukonClient
    Private _blockUntilConnectedYukonClientDecorator As YukonClient.BlockUntilConnectedAsyncYukonClientDecorator
    Private _runAfterStartYukonClientDecorator As YukonClient.RunAfterStartYukonClientDecorator
    Private _asyncYukonClientDecorator As YukonClient.AsyncYukonClientDecorator
    ''' <summary>
    ''' Set in every supported branch of InitSessionControlAdapter. InitMeasurementRecorderAdapter
    ''' wraps it, so measurement events arrive through the session chain, not from the raw client.
    ''' </summary>
    Private _yukonConnectionAndRecordingDecorator As YukonAdapters.QueueAfterStartYukonClientDecorator
    ''' <summary>
    ''' Holds a replay-disabled, replay-enabled or reanalyze-enabled decorator, depending on the
    ''' interface type.
    ''' </summary>
    Private _rawReplayYukonClientDecorator As YukonAdapters.IRawReplayModeYukonClientDecorator
    ''' <summary>
    ''' Only set for USB, Replay, Reanalyze and USBSerial; otherwise it stays Nothing, which
    ''' DisposeYukonClient checks for.
    ''' </summary>
    Private _measurementStartYukonClientDecorator As YukonAdapters.IMeasurementStartYukonClientDecorator
    ''' <summary>
    ''' Only set in the USB-like branch. InitStateAdapter and DisposeSessionControlAdapter both test
    ''' it for Nothing.
    ''' </summary>
    Private _usbYukonClientDecorator As YukonAdapters.InitialProfileYukonClientDecorator
    ''' <summary>
    ''' Only set for WifiAccessPoint.
    ''' </summary>
    Private _wifiYukonClientDecorator As YukonAdapters.WifiYukonClientDecorator
    ''' <summary>
    ''' Each state dispatcher listens to a different layer of the chain, so the state adapter can
    ''' see state reported by each layer.
    ''' </summary>
    Private _blockUntilConnectedStateEventDispatcher As YukonStateEventDispatcher
    Private _yukonClientStateEventDispatcher As YukonStateEventDispatcher
    Private _wifiStateEventDispatcher As YukonStateEventDispatcher
    Private _usbStateEventDispatcher As YukonStateEventDispatcher
    Private _yukonSettingsEventDispatcher As YukonSettingsEventDispatcher
    Private _yukonMeasurementEventDispatcher As YukonMeasurementEventDispatcher
    Private _yukonWaveDownloadEventDispatcher As YukonWaveDownloadEventDispatcher
    Private _yukonBatteryDataEventDispatcher As YukonBatteryDataEventDispatcher
    Private _yukonPendingSleepTimeDataEventDispatcher As YukonPendingSleepTimeDataEventDispatcher
    Private _yukonTriggerModeEventDispatcher As YukonTriggerModeEventDispatcher
    Private _yukonZeroStabilizingCountdownDurationDataEventDispatcher As YukonZeroStabilizingCountdownDurationDataEventDispatcher
    Private _yukonReanalizingRawDataFinishedEventDispatcher As YukonReanalizingRawDataFinishedEventDispatcher
    Private _yukonClientAdapter As YukonAdapters.SessionControlAdapterBase
    Private _yukonStateAdapter As YukonAdapters.YukonStateAdapter
    Private _yukonMeasurementRecorderAdapter As YukonAdapters.MeasurementRecorderAdapter
    Private _yukonSettingsAdapter As YukonAdapters.YukonSettingsAdapter
    Private _yukonSkipZeroStabilizingAdapter As YukonAdapters.SkipZeroStabilizationAdapter
    Private _yukonWaveDownloadAdapter As YukonAdapters.DownloadFullResolutionWaveAdapter
    Private _yukonBatteryDataAdapter As YukonAdapters.BatteryDataAdapter
    Private _yukonCancelPendingSleepAdapter As YukonAdapters.CancelPendingSleepAdapter
    Private _yukonPendingSleepTimeDataAdapter As YukonAdapters.YukonPendingSleepTimeDataAdapter
    Private _yukonTriggerModeDataAdapter As YukonAdapters.YukonTriggerModeDataAdapter
    Private _yukonManualRecordMeasurementsAdapter As YukonAdapters.ManualRecordMeasurementsAdapter
    Private _yukonReanalizeRawDataAdapter As YukonAdapters.ReanalizeRawDataAdapter
    Private _yukonUpdateMeasurementProfileLibraryAdapter As YukonAdapters.UpdateMeasurementProfileLibraryAdapter
    Private _yukonFileTransferAdapter As YukonAdapters.YukonFileTransferAdapter
    Private _yukonMeasurementDecorator As YukonAdapters.YukonMeasurementDecorator
    Private _yukonSettingsDecorator As YukonAdapters.YukonSettingsDecorator
    ''' <summary>
    ''' Set by Dispose(Boolean), so a second Dispose call skips InternalDispose.
    ''' </summary>
    Private _isDisposed As Boolean

    ''' <summary>
    ''' All wiring runs here. An unsupported interface type therefore fails the constructor with the
    ''' NotSupportedException thrown in InitSessionControlAdapter.
    ''' </summary>
    Public Sub New(yukonConnectionSettings As YukonConnectionSettings, settingsWrapper As SettingsWrapper, messenger As GalaSoft.MvvmLight.Messaging.IMessenger)
        _yukonConnectionSettings = yukonConnectionSettings
        _settingsWrapper = settingsWrapper
        _messenger = messenger
        Initialize()
    End Sub

    Private Sub Initialize()
        _log.Info($"{GetHashCode()}::Enter")
        ' Registered before any client object is created; InternalDispose undoes both
        ' registrations with YukonDependencyFactory.Reset.
        YukonDependencyFactory.Register(New YukonAdapters.ThreadSleeperFactory())
        YukonDependencyFactory.Register(New YukonAdapters.TcpClientFactory())
        ' Must run first, because every later Init method reads _yukonClient.
        InitYukonClient()
        ' Must precede InitStateAdapter and InitMeasurementRecorderAdapter, which read the
        ' decorators set here.
        InitSessionControlAdapter()
        InitStateAdapter()
        InitSettingsAdapter()
        InitMeasurementRecorderAdapter()
        InitWaveDownloadAdapter()
        InitSkipZeroStabilizingAdapter()
        InitBatteryDataAdapter()
        InitCancelPendingSleepAdapter()
        InitPendingSleepTimeDataAdapter()
        InitTriggerModeDataAdapter()
        InitManualRecordMeasurementsAdapter()
        InitReanalizeRawDataAdapter()
        InitUpdateMeasurementProfileLibraryAdapter()
        InitFileTransferAdapter()
        _log.Info($"{GetHashCode()}::Exit")
    End Sub

    ''' <summary>
    ''' Picks the transporter, builds the command set and sequence factory on it, and creates the
    ''' raw client from that factory.
    ''' </summary>
    Private Sub InitYukonClient()
        If _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.USBSerial Then
            ' USBSerial is the only type that uses a serial link. Every other type, including USB,
            ' Replay and Reanalyze, connects over TCP to TcpEndpoint.
            _yukonTransporter = New YukonSerialTransporter()
        Else
            Dim tcpPort = GetPortBasedOnConnectionType()
            _yukonTransporter = New YukonProtocol.TcpTransport.VersionedTcpPacketsKeepConnectionAliveTransporter(_yukonConnectionSettings.TcpEndpoint.ToString(), tcpPort)
        End If

        ' The commands are bound to the transporter chosen above, so everything the sequence
        ' factory and client send goes through it.
        Dim allCommands = YukonProtocol.Commands.CommandsFactory.Instance.GetCommands(_yukonTransporter)
        ' Waits 1 second for idle after connecting; the reconnect wait is set as a plain integer
        ' on the factory.
        _yukonSequenceFactory = New YukonClient.YukonSequenceFactory(allCommands) With {
            .WaitTimeForIdleOnConnect = TimeSpan.FromMilliseconds(1000),
            .WaitTimeForReconnectAfterException = 10000
        }
        If _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.USB OrElse
                _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.Replay OrElse
                _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.Reanalyze Then
            ' USB, Replay and Reanalyze also add the cached-measurement sequence with the full
            ' wave. This matches the full-wave translator that InitMeasurementRecorderAdapter
            ' picks for the same three types; USBSerial gets neither.
            _yukonSequenceFactory.WithGetCachedMeasurementSequenceWithFullWaveSequence(allCommands)
        End If

        _yukonClient = YukonClient.YukonClientFactory.Create(_yukonSequenceFactory)
    End Sub

    ''' <summary>
    ''' The checks run one after the other, and no type matches both, so at most one of them changes
    ''' the value. Example: API gives the API port, Replay gives the scanner's CurrentPort, and
    ''' WifiAccessPoint keeps the default.
    ''' </summary>
    Private Function GetPortBasedOnConnectionType() As Integer
        Dim tcpPort As Integer = TouchGen3TcpPortNumber
        If _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.API Then
            tcpPort = LocalMeasurementApiKlondikeTcpPortNumber
        End If
        If _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.USB OrElse
                _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.Replay OrElse
                _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.Reanalyze Then
            tcpPort = _yukonConnectionSettings.TcpPortScanner.CurrentPort
        End If
        Return tcpPort
    End Function

    ''' <summary>
    ''' Builds the decorator chain from the inside out. Every branch starts from the same
    ''' block-until-connected and run-after-start base, adds type-specific layers, and ends with an
    ''' AsyncYukonClientDecorator handed to the session control adapter stored in
    ''' _yukonClientAdapter.
    ''' </summary>
    Private Sub InitSessionControlAdapter()
        ' Built for every type, so InitStateAdapter always finds it set. For USBSerial it is
        ' replaced by one that waits at most 10 seconds.
        _blockUntilConnectedYukonClientDecorator = New YukonClient.BlockUntilConnectedAsyncYukonClientDecorator(_yukonClient)
        If _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.USBSerial Then
            _blockUntilConnectedYukonClientDecorator = New YukonClient.BlockUntilConnectedAsyncYukonClientDecorator(_yukonClient, TimeSpan.FromSeconds(10))
        End If

        ' The common base for all branches; it also receives the raw client alongside the
        ' block-until-connected decorator.
        _runAfterStartYukonClientDecorator = New YukonClient.RunAfterStartYukonClientDecorator(_blockUntilConnectedYukonClientDecorator, _yukonClient)

        If _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.WifiAccessPoint Then
            ' WifiAccessPoint chain, from inner to outer: run-after-start, replay disabled,
            ' queue-after-start, Wifi connection, async. The Wifi layer gets the network name, the
            ' password and the TCP endpoint.
            _rawReplayYukonClientDecorator = New YukonAdapters.RawReplayModeDisabledYukonClientDecorator(_runAfterStartYukonClientDecorator, _yukonClient, _yukonClient)
            _yukonConnectionAndRecordingDecorator = New YukonAdapters.QueueAfterStartYukonClientDecorator(_rawReplayYukonClientDecorator, _rawReplayYukonClientDecorator)
            Dim wifiConnectionInfo = New YukonAdapters.WifiConnectionInfo(
                New String() {TouchGen3WifiSSID},
                StandardYukonWifiPassword,
                _yukonConnectionSettings.TcpEndpoint
            )
            _wifiYukonClientDecorator = New YukonAdapters.WifiYukonClientDecorator(_yukonConnectionAndRecordingDecorator, wifiConnectionInfo)
            _asyncYukonClientDecorator = New YukonClient.AsyncYukonClientDecorator(_wifiYukonClientDecorator)
            _yukonClientAdapter = New YukonAdapters.WifiYukonSessionControlAdapter(_asyncYukonClientDecorator, _messenger)
        ElseIf _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.USB OrElse
                _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.Replay OrElse
                _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.Reanalyze OrElse
                _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.USBSerial Then
            ' The initial-profile decorator sits directly on the base. It is also passed
            ' separately to YukonSessionControlAdapter and kept for the state dispatcher.
            _usbYukonClientDecorator = New YukonAdapters.InitialProfileYukonClientDecorator(_runAfterStartYukonClientDecorator, _yukonClient, _yukonClient)
            If _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.Replay Then
                ' Replay and Reanalyze get their mode decorators with the messenger, and
                ' AutoQuickStartDecider.GetFailing() instead of the decider from the settings.
                _rawReplayYukonClientDecorator = New YukonAdapters.RawReplayModeEnabledYukonClientDecorator(_usbYukonClientDecorator, _yukonClient, _yukonClient, _messenger)
                _measurementStartYukonClientDecorator = New YukonAdapters.AutoQuickStartYukonClientDecorator(_rawReplayYukonClientDecorator, _rawReplayYukonClientDecorator, YukonAdapters.AutoQuickStartDecider.GetFailing(), _yukonClient, _settingsWrapper)
            ElseIf _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.Reanalyze Then
                _rawReplayYukonClientDecorator = New YukonAdapters.RawReanalyzeModeEnabledYukonClientDecorator(_usbYukonClientDecorator, _yukonClient, _yukonClient, _messenger)
                _measurementStartYukonClientDecorator = New YukonAdapters.AutoQuickStartYukonClientDecorator(_rawReplayYukonClientDecorator, _rawReplayYukonClientDecorator, YukonAdapters.AutoQuickStartDecider.GetFailing(), _yukonClient, _settingsWrapper)
            Else
                _rawReplayYukonClientDecorator = New YukonAdapters.RawReplayModeDisabledYukonClientDecorator(_usbYukonClientDecorator, _yukonClient, _yukonClient)
                ' Live USB and USBSerial use the AutoQuickStartDecider supplied in the connection
                ' settings.
                _measurementStartYukonClientDecorator = New YukonAdapters.AutoQuickStartYukonClientDecorator(_rawReplayYukonClientDecorator, _rawReplayYukonClientDecorator, _yukonConnectionSettings.AutoQuickStartDecider, _yukonClient, _settingsWrapper)
            End If
            ' Chain for these four types: run-after-start, initial profile, raw mode, auto quick
            ' start, queue-after-start, async.
            _yukonConnectionAndRecordingDecorator = New YukonAdapters.QueueAfterStartYukonClientDecorator(_measurementStartYukonClientDecorator, _measurementStartYukonClientDecorator)
            _asyncYukonClientDecorator = New YukonClient.AsyncYukonClientDecorator(_yukonConnectionAndRecordingDecorator)
            _yukonClientAdapter = New YukonAdapters.YukonSessionControlAdapter(_asyncYukonClientDecorator, _usbYukonClientDecorator, _messenger)
        ElseIf _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.API Then
            ' API chain: run-after-start, replay disabled, queue-after-start, async. There is no
            ' Wifi or initial-profile layer, so neither of those fields is set.
            _rawReplayYukonClientDecorator = New YukonAdapters.RawReplayModeDisabledYukonClientDecorator(_runAfterStartYukonClientDecorator, _yukonClient, _yukonClient)
            _yukonConnectionAndRecordingDecorator = New YukonAdapters.QueueAfterStartYukonClientDecorator(_rawReplayYukonClientDecorator, _rawReplayYukonClientDecorator)
            _asyncYukonClientDecorator = New YukonClient.AsyncYukonClientDecorator(_yukonConnectionAndRecordingDecorator)
            _yukonClientAdapter = New YukonAdapters.IpYukonSessionControlAdapter(_asyncYukonClientDecorator, _messenger)
        Else
            Throw New NotSupportedException($"Unsupported connection interface type: {_yukonConnectionSettings.InterfaceType}")
        End If
    End Sub

    ''' <summary>
    ''' Gathers one state dispatcher for each chain layer that exists. Example: WifiAccessPoint
    ''' yields raw client, block-until-connected and Wifi (three); USB yields raw client,
    ''' block-until-connected and initial profile (three); API yields only the first two.
    ''' </summary>
    Private Sub InitStateAdapter()
        Dim readStates = New List(Of IReportAYukonState)
        _yukonClientStateEventDispatcher = New YukonStateEventDispatcher(_yukonClient)
        readStates.Add(_yukonClientStateEventDispatcher)
        If _blockUntilConnectedYukonClientDecorator IsNot Nothing Then
            _blockUntilConnectedStateEventDispatcher = New YukonStateEventDispatcher(_blockUntilConnectedYukonClientDecorator)
            readStates.Add(_blockUntilConnectedStateEventDispatcher)
        End If
        If _wifiYukonClientDecorator IsNot Nothing Then
            _wifiStateEventDispatcher = New YukonStateEventDispatcher(_wifiYukonClientDecorator)
            readStates.Add(_wifiStateEventDispatcher)
        End If
        If _usbYukonClientDecorator IsNot Nothing Then
            _usbStateEventDispatcher = New YukonStateEventDispatcher(_usbYukonClientDecorator)
            readStates.Add(_usbStateEventDispatcher)
        End If
        _yukonStateAdapter = New YukonAdapters.YukonStateAdapter(readStates)
    End Sub

    ''' <summary>
    ''' Settings events come from the raw client and are filtered by a decorator that knows the
    ''' interface type; the adapter writes through the raw client and the settings wrapper.
    ''' </summary>
    Private Sub InitSettingsAdapter()
        _yukonSettingsEventDispatcher = New YukonSettingsEventDispatcher(_yukonClient)
        _yukonSettingsDecorator = New YukonAdapters.YukonSettingsDecorator(_yukonSettingsEventDispatcher, _yukonConnectionSettings.InterfaceType)
        _yukonSettingsAdapter = New YukonAdapters.YukonSettingsAdapter(_yukonSettingsDecorator, _yukonClient, _yukonClient, _settingsWrapper)
    End Sub

    Private Sub InitMeasurementRecorderAdapter()
        ' Wraps the queue-after-start decorator rather than the raw client, so it depends on
        ' InitSessionControlAdapter having run.
        _yukonMeasurementDecorator = New YukonAdapters.YukonMeasurementDecorator(_yukonConnectionAndRecordingDecorator, _yukonConnectionSettings.InterfaceType)
        _yukonMeasurementEventDispatcher = New YukonMeasurementEventDispatcher(_yukonMeasurementDecorator)

        ' Preview-wave translation is the default. Only USB, Replay and Reanalyze switch to
        ' full-wave results, matching the extra sequence added in InitYukonClient;
        ' WifiAccessPoint, API and USBSerial stay on preview.
        Dim measurementWaveResultTranslatorFactory As IMeasurementWaveResultTranslatorFactory = New MeasurementWaveResultTranslatorFactory(Of MeasurementPreviewWaveResultTranslator)()
        If _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.USB OrElse
                _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.Replay OrElse
                _yukonConnectionSettings.InterfaceType = ConnectionInterfaceType.Reanalyze Then
            measurementWaveResultTranslatorFactory = New MeasurementWaveResultTranslatorFactory(Of MeasurementFullWaveResultTranslator)()
        End If
        _yukonMeasurementRecorderAdapter = New YukonAdapters.MeasurementRecorderAdapter(_yukonMeasurementEventDispatcher, measurementWaveResultTranslatorFactory, _messenger)
    End Sub

    ''' <summary>
    ''' Each of the following feature adapters is bound to the raw client, either directly or
    ''' through its own event dispatcher.
    ''' </summary>
    Private Sub InitWaveDownloadAdapter()
        _yukonWaveDownloadEventDispatcher = New YukonWaveDownloadEventDispatcher(_yukonClient)
        _yukonWaveDownloadAdapter = New YukonAdapters.DownloadFullResolutionWaveAdapter(_yukonClient, _yukonWaveDownloadEventDispatcher)
    End Sub

    Private Sub InitSkipZeroStabilizingAdapter()
        ' The countdown-duration dispatcher and the skip adapter share the raw client, so the
        ' adapter can act on the countdown it reports.
        _yukonZeroStabilizingCountdownDurationDataEventDispatcher = New YukonZeroStabilizingCountdownDurationDataEventDispatcher(_yukonClient)
        _yukonSkipZeroStabilizingAdapter = New YukonAdapters.SkipZeroStabilizationAdapter(_yukonClient, _yukonZeroStabilizingCountdownDurationDataEventDispatcher)
    End Sub

    Private Sub InitBatteryDataAdapter()
        _yukonBatteryDataEventDispatcher = New YukonBatteryDataEventDispatcher(_yukonClient)
        _yukonBatteryDataAdapter = New YukonAdapters.BatteryDataAdapter(_yukonBatteryDataEventDispatcher)
    End Sub

    Private Sub InitPendingSleepTimeDataAdapter()
        _yukonPendingSleepTimeDataEventDispatcher = New YukonPendingSleepTimeDataEventDispatcher(_yukonClient)
        _yukonPendingSleepTimeDataAdapter = New YukonAdapters.YukonPendingSleepTimeDataAdapter(_yukonPendingSleepTimeDataEventDispatcher)
    End Sub

    Private Sub InitCancelPendingSleepAdapter()
        ' Has no dispatcher of its own; it only issues commands through the raw client.
        _yukonCancelPendingSleepAdapter = New YukonAdapters.CancelPendingSleepAdapter(_yukonClient)
    End Sub

    Private Sub InitTriggerModeDataAdapter()
        _yukonTriggerModeEventDispatcher = New YukonTriggerModeEventDispatcher(_yukonClient)
        _yukonTriggerModeDataAdapter = New YukonAdapters.YukonTriggerModeDataAdapter(_yukonTriggerModeEventDispatcher)
    End Sub

    Private Sub InitManualRecordMeasurementsAdapter()
        ' Uses the raw client and the messenger with no dispatcher.
        _yukonManualRecordMeasurementsAdapter = New YukonAdapters.ManualRecordMeasurementsAdapter(_yukonClient, _messenger)
    End Sub

    Private Sub InitReanalizeRawDataAdapter()
        ' The adapter learns of finished reanalysis through this dispatcher and reports through
        ' the messenger.
        _yukonReanalizingRawDataFinishedEventDispatcher = New YukonReanalizingRawDataFinishedEventDispatcher(_yukonClient)
        _yukonReanalizeRawDataAdapter = New YukonAdapters.ReanalizeRawDataAdapter(_yukonReanalizingRawDataFinishedEventDispatcher, _messenger)
    End Sub

    Private Sub InitUpdateMeasurementProfileLibraryAdapter()
        _yukonUpdateMeasurementProfileLibraryAdapter = New YukonAdapters.UpdateMeasurementProfileLibraryAdapter(_yukonClient, _messenger)
    End Sub

    Private Sub InitFileTransferAdapter()
        ' The raw client fills all four client parameters.
        _yukonFileTransferAdapter = New YukonAdapters.YukonFileTransferAdapter(_yukonClient, _yukonClient, _yukonClient, _yukonClient, _messenger)
    End Sub

    ''' <summary>
    ''' Disposes in a fixed order: wait for offline, feature adapters (each before its dispatcher),
    ''' state, settings, battery, measurement, wave download, the last two adapters, the session
    ''' chain, then the client layers and transporter. Outer objects go before the ones they wrap.
    ''' </summary>
    Private Sub InternalDispose()
        _log.Info(CStr(GetHashCode()) & "::Enter")
        ' Runs before anything is released, so _yukonClient still exists while its state is
        ' polled.
        AwaitConnectionCloseWithTimeout()
        DisposeReanalizeRawDataAdapter()
        DisposeManualRecordMeasurementsAdapter()
        DisposeTriggerModeDataAdapter()
        DisposePendingSleepTimeDataAdapter()
        DisposeCancelPendingSleepAdapter()
        DisposeSkipZeroStabilizingAdapter()
        DisposeStateAdapter()
        DisposeSettingsAdapter()
        DisposeBatteryDataAdapter()
        DisposeMeasurementRecorderAdapter()
        DisposeWaveDownloadAdapter()
        ' Unlike the helper methods, these two are disposed but their fields are left set.
        _yukonUpdateMeasurementProfileLibraryAdapter?.Dispose()
        _yukonFileTransferAdapter?.Dispose()
        DisposeSessionControlAdapter()
        DisposeYukonClient()
        ' Undoes the two registrations made at the start of Initialize.
        YukonDependencyFactory.Reset()
        _log.Info(CStr(GetHashCode()) & "::Dispose Finished")
    End Sub

    ''' <summary>
    ''' Polls the client state every 300 ms, up to 10 times (about 3 seconds), and returns as soon
    ''' as it is an OfflineState. It only waits; it does not close the connection itself. Example:
    ''' if the fifth check sees offline, waited ends at 4 and no timeout is logged.
    ''' </summary>
    Private Sub AwaitConnectionCloseWithTimeout()
        Dim waited As Integer = 0
        While Not TypeOf _yukonClient.State Is OfflineState AndAlso waited < 10
            _log.Warn($"Current State '{_yukonClient.State}' - Awaiting offline state...")
            Threading.Thread.Sleep(300)
            waited += 1
        End While
        If waited >= 10 Then
            ' After the full wait, waited is 10, so the message reports 3000 ms.
            _log.Warn($"Timeout after waiting for offline state more than {waited * 300}ms - disposing anyway...")
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the following helpers: dispose the adapter, then its dispatcher, and clear
    ''' each field so a repeated call skips it.
    ''' </summary>
    Private Sub DisposeReanalizeRawDataAdapter()
        If _yukonReanalizeRawDataAdapter IsNot Nothing Then
            _yukonReanalizeRawDataAdapter.Dispose()
            _yukonReanalizeRawDataAdapter = Nothing
        End If
        If _yukonReanalizingRawDataFinishedEventDispatcher IsNot Nothing Then
            _yukonReanalizingRawDataFinishedEventDispatcher.Dispose()
            _yukonReanalizingRawDataFinishedEventDispatcher = Nothing
        End If
    End Sub

    Private Sub DisposeManualRecordMeasurementsAdapter()
        If _yukonManualRecordMeasurementsAdapter IsNot Nothing Then
            _yukonManualRecordMeasurementsAdapter.Dispose()
            _yukonManualRecordMeasurementsAdapter = Nothing
        End If
    End Sub

    Private Sub DisposeTriggerModeDataAdapter()
        If _yukonTriggerModeDataAdapter IsNot Nothing Then
            _yukonTriggerModeDataAdapter.Dispose()
            _yukonTriggerModeDataAdapter = Nothing
        End If
        If _yukonTriggerModeEventDispatcher IsNot Nothing Then
            _yukonTriggerModeEventDispatcher.Dispose()
            _yukonTriggerModeEventDispatcher = Nothing
        End If
    End Sub

    Private Sub DisposePendingSleepTimeDataAdapter()
        If _yukonPendingSleepTimeDataAdapter IsNot Nothing Then
            _yukonPendingSleepTimeDataAdapter.Dispose()
            _yukonPendingSleepTimeDataAdapter = Nothing
        End If
        If _yukonPendingSleepTimeDataEventDispatcher IsNot Nothing Then
            _yukonPendingSleepTimeDataEventDispatcher.Dispose()
            _yukonPendingSleepTimeDataEventDispatcher = Nothing
        End If
    End Sub

    Private Sub DisposeCancelPendingSleepAdapter()
        If _yukonCancelPendingSleepAdapter IsNot Nothing Then
            _yukonCancelPendingSleepAdapter.Dispose()
            _yukonCancelPendingSleepAdapter = Nothing
        End If
    End Sub

    Private Sub DisposeSkipZeroStabilizingAdapter()
        If _yukonSkipZeroStabilizingAdapter IsNot Nothing Then
            _yukonSkipZeroStabilizingAdapter.Dispose()
            _yukonSkipZeroStabilizingAdapter = Nothing
        End If
        If _yukonZeroStabilizingCountdownDurationDataEventDispatcher IsNot Nothing Then
            _yukonZeroStabilizingCountdownDurationDataEventDispatcher.Dispose()
            _yukonZeroStabilizingCountdownDurationDataEventDispatcher = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The state adapter goes first, then every dispatcher it was given; dispatchers for layers
    ''' that were never built are Nothing and are skipped.
    ''' </summary>
    Private Sub DisposeStateAdapter()
        If _yukonStateAdapter IsNot Nothing Then
            _yukonStateAdapter.Dispose()
            _yukonStateAdapter = Nothing
        End If
        If _yukonClientStateEventDispatcher IsNot Nothing Then
            _yukonClientStateEventDispatcher.Dispose()
            _yukonClientStateEventDispatcher = Nothing
        End If
        If _blockUntilConnectedStateEventDispatcher IsNot Nothing Then
            _blockUntilConnectedStateEventDispatcher.Dispose()
            _blockUntilConnectedStateEventDispatcher = Nothing
        End If
        If _wifiStateEventDispatcher IsNot Nothing Then
            _wifiStateEventDispatcher.Dispose()
            _wifiStateEventDispatcher = Nothing
        End If
        If _usbStateEventDispatcher IsNot Nothing Then
            _usbStateEventDispatcher.Dispose()
            _usbStateEventDispatcher = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Outermost first: the adapter, then the decorator it reads, then the dispatcher under that
    ''' decorator.
    ''' </summary>
    Private Sub DisposeSettingsAdapter()
        If _yukonSettingsAdapter IsNot Nothing Then
            _yukonSettingsAdapter.Dispose()
            _yukonSettingsAdapter = Nothing
        End If
        If _yukonSettingsDecorator IsNot Nothing Then
            _yukonSettingsDecorator.Dispose()
            _yukonSettingsDecorator = Nothing
        End If
        If _yukonSettingsEventDispatcher IsNot Nothing Then
            _yukonSettingsEventDispatcher.Dispose()
            _yukonSettingsEventDispatcher = Nothing
        End If
    End Sub

    Private Sub DisposeBatteryDataAdapter()
        If _yukonBatteryDataAdapter IsNot Nothing Then
            _yukonBatteryDataAdapter.Dispose()
            _yukonBatteryDataAdapter = Nothing
        End If
        If _yukonBatteryDataEventDispatcher IsNot Nothing Then
            _yukonBatteryDataEventDispatcher.Dispose()
            _yukonBatteryDataEventDispatcher = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Recorder, then its dispatcher, then the measurement decorator the dispatcher listens to,
    ''' following the reverse of InitMeasurementRecorderAdapter.
    ''' </summary>
    Private Sub DisposeMeasurementRecorderAdapter()
        If _yukonMeasurementRecorderAdapter IsNot Nothing Then
            _yukonMeasurementRecorderAdapter.Dispose()
            _yukonMeasurementRecorderAdapter = Nothing
        End If
        If _yukonMeasurementEventDispatcher IsNot Nothing Then
            _yukonMeasurementEventDispatcher.Dispose()
            _yukonMeasurementEventDispatcher = Nothing
        End If
        If _yukonMeasurementDecorator IsNot Nothing Then
            _yukonMeasurementDecorator.Dispose()
            _yukonMeasurementDecorator = Nothing
        End If
    End Sub

    Private Sub DisposeWaveDownloadAdapter()
        If _yukonWaveDownloadAdapter IsNot Nothing Then
            _yukonWaveDownloadAdapter.Dispose()
            _yukonWaveDownloadAdapter = Nothing
        End If
        If _yukonWaveDownloadEventDispatcher IsNot Nothing Then
            _yukonWaveDownloadEventDispatcher.Dispose()
            _yukonWaveDownloadEventDispatcher = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Releases the session adapter, then the Wifi or initial-profile decorator, then the
    ''' queue-after-start decorator; the async decorator is only cleared.
    ''' </summary>
    Private Sub DisposeSessionControlAdapter()
        If _yukonClientAdapter IsNot Nothing Then
            _yukonClientAdapter.Dispose()
            _yukonClientAdapter = Nothing
        End If
        If _wifiYukonClientDecorator IsNot Nothing Then
            _wifiYukonClientDecorator.Dispose()
            _wifiYukonClientDecorator = Nothing
        End If
        If _usbYukonClientDecorator IsNot Nothing Then
            _usbYukonClientDecorator.Dispose()
            _usbYukonClientDecorator = Nothing
        End If
        If _yukonConnectionAndRecordingDecorator IsNot Nothing Then
            _yukonConnectionAndRecordingDecorator.Dispose()
            _yukonConnectionAndRecordingDecorator = Nothing
        End If
        If _asyncYukonClientDecorator IsNot Nothing Then
            _asyncYukonClientDecorator = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Of the client layers, only the raw-mode and measurement-start decorators are disposed;
    ''' run-after-start, block-until-connected, the raw client and the sequence factory are just
    ''' released. The transporter is disposed last, after everything that sends through it.
    ''' </summary>
    Private Sub DisposeYukonClient()
        If _rawReplayYukonClientDecorator IsNot Nothing Then
            _rawReplayYukonClientDecorator.Dispose()
            _rawReplayYukonClientDecorator = Nothing
        End If
        If _measurementStartYukonClientDecorator IsNot Nothing Then
            _measurementStartYukonClientDecorator.Dispose()
            _measurementStartYukonClientDecorator = Nothing
        End If
        If _runAfterStartYukonClientDecorator IsNot Nothing Then
            _runAfterStartYukonClientDecorator = Nothing
        End If
        If _blockUntilConnectedYukonClientDecorator IsNot Nothing Then
            _blockUntilConnectedYukonClientDecorator = Nothing
        End If
        If _yukonClient IsNot Nothing Then
            _yukonClient = Nothing
        End If
        If _yukonSequenceFactory IsNot Nothing Then
            _yukonSequenceFactory = Nothing
        End If
        If _yukonTransporter IsNot Nothing Then
            CType(_yukonTransporter, IDisposable).Dispose()
            _yukonTransporter = Nothing
        End If
    End Sub

    ''' <summary>
    ''' InternalDispose runs only on the first call with disposing True. The flag is set on every
    ''' path, so a call with False also blocks later cleanup.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                InternalDispose()
            End If
        End If
        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Suppresses finalization because managed cleanup has already run through Dispose(True).
        GC.SuppressFinalize(Me)
    End Sub

End Class
