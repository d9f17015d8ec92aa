' Builds and tears down the objects that link one Klondike device connection to the view model: a
' packet transporter to the device's TCP port, a KlondikeClient driven by start, loop and stop
' sequences, and adapters that each wrap the client, mostly through a dispatcher proxy. The
' constructor picks the variant from the connection type and runs the Init steps in a fixed order,
' because later steps read fields that earlier steps set, such as the client, the USB stop
' sequence and the Wi-Fi or USB client proxy. Dispose runs the matching teardown once, freeing
' adapters before their proxies and the transporter last, then undoes the DependencyFactory
' registrations made at start.
Imports System.Net
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Klondike
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection
Imports Talbelia.Astatine.Klondike
Imports Talbelia.Klondike.KlondikeClient
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeClient.Sequences
Imports Talbelia.Klondike.KlondikeProtocol
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.IdTupleDictionaryWave
Imports Talbelia.Klondike.KlondikeProtocol.Json
Imports Talbelia.Klondike.KlondikeWifi

Public Class KlondikeDeviceModel : Implements IDisposable

#Region "Constants"

    ''' <summary>
    ''' Public so other code can use it as the default device address; nothing in this class reads
    ''' it.
    ''' </summary>
    Public Const StandardNuggetIP As String = "192.168.100.76"
    ''' <summary>
    ''' Used for every connection type; InitKlondikeClient pairs it with the endpoint's address
    ''' text.
    ''' </summary>
    Private Const StandardKlondikeTcpPortNumber As Long = 47806
    ''' <summary>
    ''' The two network names here and the shared password are handed to WifiConnectionInfo, and
    ''' only for the remote connection type.
    ''' </summary>
    Private Const StandardKlondikeWifiSSID As String = "Nugget"
    Private Const TouchKlondikeWifiSSID As String = "Touch"
    Private Const StandardKlondikeWifiPassword As String = "12345678"

#End Region

#Region "Private fields"

    Private Shared ReadOnly _log As Logger = New Logger(GetType(KlondikeDeviceModel).FullName)
    Private ReadOnly _settingsWrapper As SettingsWrapper
    Private ReadOnly _messenger As IMessenger
    ''' <summary>
    ''' Compared by identity with the connection type classes to choose the client variant, the
    ''' session proxy, the connector label and the wave translator; it stays fixed for the object's
    ''' lifetime.
    ''' </summary>
    Private ReadOnly _connectionType As Type
    Private _klondikePacketsTransporter As ITransportCommands
    ''' <summary>
    ''' Every adapter below is built around this client; it becomes Nothing only during disposal.
    ''' </summary>
    Private _klondikeClient As KlondikeClient
    ''' <summary>
    ''' Set only for the USB Klondike type; InitStateAdapter tests it for Nothing to decide whether
    ''' the stop sequence's state is reported.
    ''' </summary>
    Private _usbKlondikeStopSequence As UsbKlondikeStopSequence
    Private _backgroundKlondikeSessionController As BackgroundKlondikeSessionController
    ''' <summary>
    ''' At most one of the two client proxies is set, and whichever is set is what the background
    ''' session controller drives instead of the bare client.
    ''' </summary>
    Private _wifiKlondikeClientProxy As WifiKlondikeClientProxy
    Private _usbKlondikeClientProxy As UsbKlondikeClientProxy
    Private _klondikeMeasurementDecorator As KlondikeMeasurementDecorator
    Private _klondikeStateDispatcherProxy As KlondikeStateDispatcherProxy
    Private _usbKlondikeStopSequenceDispatcherProxy As KlondikeStateDispatcherProxy
    Private _wifiKlondikeStateDispatcherProxy As KlondikeStateDispatcherProxy
    Private _usbKlondikeStateDispatcherProxy As KlondikeStateDispatcherProxy
    Private _klondikeSettingsDispatcherProxy As KlondikeSettingsDispatcherProxy
    Private _klondikeMeasurementDispatcherProxy As KlondikeMeasurementDispatcherProxy
    Private _klondikeWaveDownloadDispatcherProxy As KlondikeWaveDownloadDispatcherProxy
    Private _klondikeBatteryDataDispatcherProxy As KlondikeBatteryDataDispatcherProxy
    Private _klondikePendingSleepTimeDataDispatcherProxy As KlondikePendingSleepTimeDataDispatcherProxy
    Private _klondikeTriggerModeDispatcherProxy As KlondikeTriggerModeDispatcherProxy
    Private _klondikeSessionControlAdapter As SessionControlAdapterBase
    Private _klondikeStateAdapter As StateAdapter
    Private _klondikeMeasurementRecorderAdapter As MeasurementRecorderAdapter
    Private _klondikeSettingsAdapter As SettingsAdapter
    Private _klondikeSkipZeroStabilizingAdapter As SkipZeroStabilizationAdapter
    Private _klondikeWaveDownloadAdapter As DownloadFullResolutionWaveAdapter
    Private _klondikeBatteryDataAdapter As BatteryDataAdapter
    Private _klondikeCancelPendingSleepAdapter As CancelPendingSleepAdapter
    Private _klondikePendingSleepTimeDataAdapter As PendingSleepTimeDataAdapter
    Private _klondikeTriggerModeDataAdapter As TriggerModeDataAdapter
    Private _klondikeManualRecordMeasurementsAdapter As ManualRecordMeasurementsAdapter
    ''' <summary>
    ''' Set by Dispose(Boolean) so later Dispose calls skip the teardown.
    ''' </summary>
    Private _isDisposed As Boolean

#End Region

    ''' <summary>
    ''' endPoint must not be Nothing, because InitKlondikeClient calls ToString on it; a connection
    ''' type other than the four known classes makes InitMeasurementRecorderAdapter throw
    ''' NotImplementedException during construction.
    ''' </summary>
    Public Sub New( _
            ByVal connectionType As Type, _
            ByVal endPoint As IPAddress, _
            ByVal settingsWrapper As SettingsWrapper, _
            ByVal messenger As IMessenger)
        _settingsWrapper = settingsWrapper
        _messenger = messenger
        _connectionType = connectionType
        Initialize(endPoint)
    End Sub

#Region "Private methods"

    ''' <summary>
    ''' The order matters: both factories are registered before InitKlondikeClient asks
    ''' DependencyFactory for an ICanSleep, the client exists before any adapter is built on it, and
    ''' the session step runs before InitStateAdapter because it creates the Wi-Fi or USB proxy
    ''' whose state is collected there.
    ''' </summary>
    Private Sub Initialize(ByVal endPoint As IPAddress)
        _log.Log(LogLevel.Enter)
        DependencyFactory.Register(New ThreadSleeperFactory())
        DependencyFactory.Register(New TcpClientFactory())
        InitKlondikeClient(endPoint)
        InitSessionControlAdapter(endPoint)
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
    End Sub

    ''' <summary>
    ''' Builds the command set over a keep-alive transporter with a JSON parser, then a sequence
    ''' factory; its main sequence is wrapped in a LoopSequence, and the client receives the
    ''' factory's start sequence, that loop and a stop sequence.
    ''' </summary>
    Private Sub InitKlondikeClient(ByVal endPoint As IPAddress)
        _klondikePacketsTransporter = New KlondikeKeepAlivePacketsTransporter(endPoint.ToString(), StandardKlondikeTcpPortNumber)
        Dim commands = New CommandsFactory().GetCommands(_klondikePacketsTransporter, New JsonParser())
        Dim sequenceFactory = New KlondikeSequenceFactory(commands, DependencyFactory.GetDependency(Of ICanSleep))

        ' The USB Klondike variant differs in two ways: the factory gets a cached-measurement
        ' sequence built over a wave sequence before CreateKlondikeSequence is called, and the
        ' stop sequence is wrapped in UsbKlondikeStopSequence and kept in a field so its state can
        ' be reported later; every other type takes the Else branch.
        If (_connectionType Is GetType(UsbKlondikeConnectionType)) Then
            sequenceFactory.GetCachedMeasurementSequence = New GetFirstCachedMeasurementSequence(commands, New GetWaveSequence(commands))
            Dim klondikeSequence = sequenceFactory.CreateKlondikeSequence()
            Dim loopSequence = New LoopSequence(klondikeSequence, DependencyFactory.GetDependency(Of ICanSleep))
            Dim stopSequence = New StopSequence(commands)
            _usbKlondikeStopSequence = New UsbKlondikeStopSequence(stopSequence)
            _klondikeClient = New KlondikeClient(sequenceFactory.StartSequence, loopSequence, _usbKlondikeStopSequence)
        Else
            Dim klondikeSequence = sequenceFactory.CreateKlondikeSequence()
            Dim loopSequence = New LoopSequence(klondikeSequence, DependencyFactory.GetDependency(Of ICanSleep))
            Dim stopSequence = New StopSequence(commands)
            _klondikeClient = New KlondikeClient(sequenceFactory.StartSequence, loopSequence, stopSequence)
        End If
    End Sub

    Private Sub InitSessionControlAdapter(ByVal endpoint As IPAddress)
        ' Remote type wraps the client in a Wi-Fi proxy given both network names, the password and
        ' the endpoint; USB Klondike wraps it in a USB proxy; local and plain USB let the
        ' controller drive the client directly.
        If (_connectionType Is GetType(RemoteKlondikeConnectionType)) Then
            Dim connectionInfo = New WifiConnectionInfo( _
                New String() {StandardKlondikeWifiSSID, TouchKlondikeWifiSSID}, _
                StandardKlondikeWifiPassword, _
                endpoint)
            _wifiKlondikeClientProxy = New WifiKlondikeClientProxy(_klondikeClient, connectionInfo)
            _backgroundKlondikeSessionController = New BackgroundKlondikeSessionController(_wifiKlondikeClientProxy)
        Else If (_connectionType Is GetType(UsbKlondikeConnectionType)) Then
            _usbKlondikeClientProxy = New UsbKlondikeClientProxy(_klondikeClient)
            _backgroundKlondikeSessionController = New BackgroundKlondikeSessionController(_usbKlondikeClientProxy)
        Else
            _backgroundKlondikeSessionController = New BackgroundKlondikeSessionController(_klondikeClient)
        End If

        ' Whatever the controller wraps, the same WifiKlondikeSessionControlAdapter type is used
        ' for all connection types, with the injected messenger.
        _klondikeSessionControlAdapter = New WifiKlondikeSessionControlAdapter( _
            _backgroundKlondikeSessionController, _
            _messenger)
    End Sub

    ''' <summary>
    ''' Gathers every state source for this connection into one StateAdapter: the client's proxy
    ''' always, plus the USB stop sequence, Wi-Fi proxy or USB proxy when present. USB Klondike
    ''' gives three sources (client, stop sequence, USB proxy), the remote type two (client, Wi-Fi
    ''' proxy), and local or plain USB only the client.
    ''' </summary>
    Private Sub InitStateAdapter()
        Dim stateList = New List(Of IReportAKlondikeState)
        _klondikeStateDispatcherProxy = New KlondikeStateDispatcherProxy(_klondikeClient)
        stateList.Add(_klondikeStateDispatcherProxy)

        If Not (_usbKlondikeStopSequence Is Nothing) Then
            _usbKlondikeStopSequenceDispatcherProxy = New KlondikeStateDispatcherProxy(_usbKlondikeStopSequence)
            stateList.Add(_usbKlondikeStopSequenceDispatcherProxy)
        End If

        If Not _wifiKlondikeClientProxy Is Nothing Then
            _wifiKlondikeStateDispatcherProxy = New KlondikeStateDispatcherProxy(_wifiKlondikeClientProxy)
            stateList.Add(_wifiKlondikeStateDispatcherProxy)
        End If

        If Not _usbKlondikeClientProxy Is Nothing Then
            _usbKlondikeStateDispatcherProxy = New KlondikeStateDispatcherProxy(_usbKlondikeClientProxy)
            stateList.Add(_usbKlondikeStateDispatcherProxy)
        End If

        _klondikeStateAdapter = New StateAdapter(stateList)
    End Sub

    ''' <summary>
    ''' The settings adapter gets the client directly as well as through its dispatcher proxy, plus
    ''' the settings wrapper from the constructor.
    ''' </summary>
    Private Sub InitSettingsAdapter()
        _klondikeSettingsDispatcherProxy = New KlondikeSettingsDispatcherProxy(_klondikeClient)
        _klondikeSettingsAdapter = New SettingsAdapter(_klondikeSettingsDispatcherProxy, _klondikeClient, _settingsWrapper)
    End Sub

    ''' <summary>
    ''' Chooses a connector label and a wave translator type; the preview translator is the default,
    ''' and only USB Klondike switches to the full-resolution one, while plain USB shares the "USB"
    ''' label but keeps the preview translator.
    ''' </summary>
    Private Sub InitMeasurementRecorderAdapter()
        Dim connectorName As String
        Dim translatorFactory As IMeasurementWaveResultTranslatorFactory = New MeasurementWaveResultTranslatorFactory(Of MeasurementPreviewWaveResultTranslator)()
        Select Case _connectionType ' store connector name for measurement recorder adapter
            Case GetType(RemoteKlondikeConnectionType)
                connectorName = "Wi-Fi"
            Case GetType(LocalKlondikeConnectionType)
                connectorName = "API Server"
            Case GetType(UsbKlondikeConnectionType)
                connectorName = "USB"
                ' use full resolution wave translator for usb connection.
                translatorFactory = New MeasurementWaveResultTranslatorFactory(Of MeasurementFullWaveResultTranslator)()
            Case GetType(UsbConnectionType)
                connectorName = "USB"
            ' Reached after the client, session and state adapters already exist, so those fields
            ' are already filled when this throws.
            Case Else
                Throw New NotImplementedException()
        End Select

        ' The measurement proxy is built on the decorator rather than the bare client, so the
        ' recorder sees measurements through the decorator that carries the connector label.
        _klondikeMeasurementDecorator = New KlondikeMeasurementDecorator(_klondikeClient, connectorName)
        _klondikeMeasurementDispatcherProxy = New KlondikeMeasurementDispatcherProxy(_klondikeMeasurementDecorator)

        _klondikeMeasurementRecorderAdapter = New MeasurementRecorderAdapter(_klondikeMeasurementDispatcherProxy, translatorFactory)
    End Sub

    Private Sub InitWaveDownloadAdapter()
        _klondikeWaveDownloadDispatcherProxy = New KlondikeWaveDownloadDispatcherProxy(_klondikeClient)
        ' The download adapter takes the client as well as the proxy built around it.
        _klondikeWaveDownloadAdapter = New DownloadFullResolutionWaveAdapter(_klondikeClient, _klondikeWaveDownloadDispatcherProxy)
    End Sub

    ''' <summary>
    ''' Like the cancel-pending-sleep and manual-record adapters, this one takes the client directly
    ''' and has no dispatcher proxy.
    ''' </summary>
    Private Sub InitSkipZeroStabilizingAdapter()
        _klondikeSkipZeroStabilizingAdapter = New SkipZeroStabilizationAdapter(_klondikeClient)
    End Sub

    Private Sub InitBatteryDataAdapter()
        _klondikeBatteryDataDispatcherProxy = New KlondikeBatteryDataDispatcherProxy(_klondikeClient)
        _klondikeBatteryDataAdapter = New BatteryDataAdapter(_klondikeBatteryDataDispatcherProxy)
    End Sub

    Private Sub InitPendingSleepTimeDataAdapter()
        _klondikePendingSleepTimeDataDispatcherProxy = New KlondikePendingSleepTimeDataDispatcherProxy(_klondikeClient)
        _klondikePendingSleepTimeDataAdapter = New PendingSleepTimeDataAdapter(_klondikePendingSleepTimeDataDispatcherProxy)
    End Sub

    Private Sub InitCancelPendingSleepAdapter
        _klondikeCancelPendingSleepAdapter = New CancelPendingSleepAdapter(_klondikeClient)
    End Sub

    Private Sub InitTriggerModeDataAdapter()
        _klondikeTriggerModeDispatcherProxy = New KlondikeTriggerModeDispatcherProxy(_klondikeClient)
        _klondikeTriggerModeDataAdapter = New TriggerModeDataAdapter(_klondikeTriggerModeDispatcherProxy)
    End Sub

    Private Sub InitManualRecordMeasurementsAdapter()
        _klondikeManualRecordMeasurementsAdapter = New ManualRecordMeasurementsAdapter(_klondikeClient, _messenger)
    End Sub

    ''' <summary>
    ''' Reverses Initialize: each adapter is disposed before the dispatcher proxy it was built on,
    ''' the session control adapter before the client proxies it uses, and the client and
    ''' transporter come last. Reset at the end undoes the registrations Initialize made.
    ''' </summary>
    Private Sub InternalDispose()
        _log.Log(LogLevel.Enter, "::Enter")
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
        DisposeSessionControlAdapter()
        DisposeKlondikeClient()
        DependencyFactory.Reset()
    End Sub

    Private Sub DisposeManualRecordMeasurementsAdapter()
        If Not _klondikeManualRecordMeasurementsAdapter Is Nothing Then
            _klondikeManualRecordMeasurementsAdapter = Nothing
        End If
    End Sub

    Private Sub DisposeTriggerModeDataAdapter()
        If Not _klondikeTriggerModeDataAdapter Is Nothing Then
            _klondikeTriggerModeDataAdapter.Dispose()
            _klondikeTriggerModeDataAdapter = Nothing
        End If

        If Not _klondikeTriggerModeDispatcherProxy Is Nothing Then
            _klondikeTriggerModeDispatcherProxy.Dispose()
            _klondikeTriggerModeDispatcherProxy = Nothing
        End If
    End Sub

    Private Sub DisposePendingSleepTimeDataAdapter()
        If Not _klondikePendingSleepTimeDataAdapter Is Nothing Then
            _klondikePendingSleepTimeDataAdapter.Dispose()
            _klondikePendingSleepTimeDataAdapter = Nothing
        End If

        If Not _klondikePendingSleepTimeDataDispatcherProxy Is Nothing Then
            _klondikePendingSleepTimeDataDispatcherProxy.Dispose()
            _klondikePendingSleepTimeDataDispatcherProxy = Nothing
        End If
    End Sub

    Private Sub DisposeCancelPendingSleepAdapter()
        If Not _klondikeCancelPendingSleepAdapter Is Nothing Then
            _klondikeCancelPendingSleepAdapter = Nothing
        End If
    End Sub

    Private Sub DisposeSkipZeroStabilizingAdapter()
        If Not _klondikeSkipZeroStabilizingAdapter Is Nothing Then
            _klondikeSkipZeroStabilizingAdapter = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Releases the StateAdapter first, then each state proxy it collected; proxies never created
    ''' for this connection type are Nothing and skipped.
    ''' </summary>
    Private Sub DisposeStateAdapter()
        If Not _klondikeStateAdapter Is Nothing Then
            _klondikeStateAdapter.Dispose()
            _klondikeStateAdapter = Nothing
        End If

        If Not _klondikeStateDispatcherProxy Is Nothing Then
            _klondikeStateDispatcherProxy.Dispose()
            _klondikeStateDispatcherProxy = Nothing
        End If

        If Not _usbKlondikeStopSequenceDispatcherProxy Is Nothing Then
            _usbKlondikeStopSequenceDispatcherProxy.Dispose()
            _usbKlondikeStopSequenceDispatcherProxy = Nothing
        End If

        If Not _wifiKlondikeStateDispatcherProxy Is Nothing Then
            _wifiKlondikeStateDispatcherProxy.Dispose()
            _wifiKlondikeStateDispatcherProxy = Nothing
        End If

        If Not _usbKlondikeStateDispatcherProxy Is Nothing Then
            _usbKlondikeStateDispatcherProxy.Dispose()
            _usbKlondikeStateDispatcherProxy = Nothing
        End If
    End Sub

    Private Sub DisposeSettingsAdapter()
        If Not _klondikeSettingsAdapter Is Nothing Then
            _klondikeSettingsAdapter.Dispose()
            _klondikeSettingsAdapter = Nothing
        End If

        If Not _klondikeSettingsDispatcherProxy Is Nothing Then
            _klondikeSettingsDispatcherProxy.Dispose()
            _klondikeSettingsDispatcherProxy = Nothing
        End If
    End Sub

    Private Sub DisposeBatteryDataAdapter()
        If Not _klondikeBatteryDataAdapter Is Nothing Then
            _klondikeBatteryDataAdapter.Dispose()
            _klondikeBatteryDataAdapter = Nothing
        End If

        If Not _klondikeBatteryDataDispatcherProxy Is Nothing Then
            _klondikeBatteryDataDispatcherProxy.Dispose()
            _klondikeBatteryDataDispatcherProxy = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the chain built in InitMeasurementRecorderAdapter from the top down: recorder, then
    ''' proxy, then the decorator beneath it.
    ''' </summary>
    Private Sub DisposeMeasurementRecorderAdapter()
        If Not _klondikeMeasurementRecorderAdapter Is Nothing Then
            _klondikeMeasurementRecorderAdapter.Dispose()
            _klondikeMeasurementRecorderAdapter = Nothing
        End If

        If Not _klondikeMeasurementDispatcherProxy Is Nothing Then
            _klondikeMeasurementDispatcherProxy.Dispose()
            _klondikeMeasurementDispatcherProxy = Nothing
        End If

        If Not _klondikeMeasurementDecorator Is Nothing Then
            _klondikeMeasurementDecorator.Dispose()
            _klondikeMeasurementDecorator = Nothing
        End If
    End Sub

    Private Sub DisposeWaveDownloadAdapter()
        If Not _klondikeWaveDownloadAdapter Is Nothing Then
            _klondikeWaveDownloadAdapter.Dispose()
            _klondikeWaveDownloadAdapter = Nothing
        End If

        If Not _klondikeWaveDownloadDispatcherProxy Is Nothing Then
            _klondikeWaveDownloadDispatcherProxy.Dispose()
            _klondikeWaveDownloadDispatcherProxy = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The adapter goes first, then whichever client proxy this connection type created.
    ''' </summary>
    Private Sub DisposeSessionControlAdapter()
        If Not _klondikeSessionControlAdapter Is Nothing Then
            _klondikeSessionControlAdapter.Dispose()
            _klondikeSessionControlAdapter = Nothing
        End If

        If Not _wifiKlondikeClientProxy Is Nothing Then
            _wifiKlondikeClientProxy.Dispose()
            _wifiKlondikeClientProxy = Nothing
        End If

        If Not _usbKlondikeClientProxy Is Nothing Then
            _usbKlondikeClientProxy.Dispose()
            _usbKlondikeClientProxy = Nothing
        End If

        If Not _backgroundKlondikeSessionController Is Nothing Then
            _backgroundKlondikeSessionController = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The transporter is disposed through its IDisposable interface after the client and USB stop
    ''' sequence references are cleared, making it the last object released before
    ''' DependencyFactory.Reset.
    ''' </summary>
    Private Sub DisposeKlondikeClient()
        If Not _klondikeClient Is Nothing Then
            _klondikeClient = Nothing
        End If

        If Not _usbKlondikeStopSequence Is Nothing Then
            _usbKlondikeStopSequence = Nothing
        End If

        If Not _klondikePacketsTransporter Is Nothing Then
            TryCast(_klondikePacketsTransporter, IDisposable).Dispose()
            _klondikePacketsTransporter = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Teardown runs only on the first call that passes True; _isDisposed is set on every path, so
    ''' after any call, including one passing False, later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._isDisposed Then
            If disposing Then
                InternalDispose()
            End If
        End If
        Me._isDisposed = True
    End Sub

#End Region

#Region "IDisposable Support"

    ''' <summary>
    ''' After the first call, repeated calls skip the teardown through _isDisposed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
