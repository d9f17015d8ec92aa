' Drives a panel for downloading full resolution waves. It turns device state messages,
' measurement updates and the auto-download settings into a UI state, and the view binds to that
' state's message text, command visibility, enablement and progress. The owner calls Update
' whenever the shown measurement changes; this decides whether the overlay is visible, records the
' measurement's raw id item and may re-apply the last device state. Device states arrive through
' the messenger and are mapped by UpdateFromKlondikeState, which on an idle device also starts an
' auto-download armed by a finished measurement. Download and cancel requests go out as messages,
' progress and completion come back the same way, and Cleanup drops the four registrations.
Imports System.Linq
Imports GalaSoft.MvvmLight
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Devices.AccuGold.Definitions

Public Class DownloadFullResolutionWaveViewModel
    Inherits ViewModelBase

    Private Shared ReadOnly Log As New Logger(GetType(DownloadFullResolutionWaveViewModel).FullName)

    Private ReadOnly _appSettings As SettingsWrapper

    Private _isOverlayVisible As Boolean = False

    Private _messageText As String

    Private _downloadUICommandEnabled As Boolean

    ''' <summary>
    ''' Last state passed to SetState; it starts as Undefined, the enum's zero value, and decides
    ''' which transitions incoming device states may make.
    ''' </summary>
    Private _lastUiState As DownloadFullResolutionWaveUiState

    ''' <summary>
    ''' Most recent device state from the messenger, kept so Update can re-apply it when the shown
    ''' measurement changes without a new state message.
    ''' </summary>
    Private _lastKlondikeState As YukonState = YukonState.Undefined

    Private _downloadProgress As Double = 0.0

    ''' <summary>
    ''' Armed by a finished measurement that qualifies for auto-download, and consumed by
    ''' HandleAutoDownload the next time an idle device state is applied while the overlay is
    ''' visible.
    ''' </summary>
    Private _pendingAutoDownload As Boolean

    ''' <summary>
    ''' Raw id item of the shown measurement; its data becomes the id sent with a download request,
    ''' and it is Nothing when the measurement isn't a device measurement or lacks that item.
    ''' </summary>
    Private _currentMeasurementKlondikeId As MeasurementItem

    Public Sub New(appSettings As SettingsWrapper)
        _appSettings = appSettings
        ' The download command's can-execute check reads DownloadUICommandEnabled, so SetState
        ' decides whether it runs; the cancel command has no such check.
        Dim cmdDownload As New TrackingRelayCommand(AddressOf OnDownloadWave, AddressOf CanDownloadWave, NameOf(DownloadFullResolutionWaveViewModel), "Download")
        _DownloadUICommand = New UICommand(cmdDownload, NameOf(My.Resources.Download), Nothing, True)
        Dim cmdCancelDownload As New TrackingRelayCommand(AddressOf OnCancelWaveDownload, NameOf(DownloadFullResolutionWaveViewModel), "CancelDownload")
        _CancelDownloadUICommand = New UICommand(cmdCancelDownload, Nothing, Nothing, True)

        ' These handlers stay registered until Cleanup removes them.
        MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnKlondikeStateChangedMessage)
        MessengerInstance.Register(Of FullResolutionWaveAvailableMessage)(Me, AddressOf OnFullResolutionWaveAvailableMessage)
        MessengerInstance.Register(Of FullResolutionWaveDownloadProgressChangedMessage)(Me, AddressOf OnFullResolutionWaveDownloadProgressChangedMessage)
        MessengerInstance.Register(Of NewMeasurementFinishedMessage)(Me, AddressOf OnNewMeasurementFinishedMessage)

        ' Gives message text, command visibility, enablement and progress known starting values.
        SetState(DownloadFullResolutionWaveUiState.Undefined)
    End Sub

    ''' <summary>
    ''' Each finished measurement first clears any earlier pending request, so only the latest one
    ''' can trigger an auto-download. A duration of 3.0 arms it under MediumLengthOrLess (limit 5.0)
    ''' but not under ShortLengthOrLess (limit 1.0), and any other mode arms it regardless of
    ''' duration. Arming only sets the flag; the download itself waits for HandleAutoDownload.
    ''' </summary>
    Private Sub OnNewMeasurementFinishedMessage(obj As NewMeasurementFinishedMessage)
        _pendingAutoDownload = False

        If Not _appSettings.IsAutoWaveDownloadEnabled Then
            Return
        End If

        Dim measurementDuration As Double = GetMeasurementDuration(obj.Content)

        Select Case _appSettings.AutoWaveDownloadMode
            Case AutoWaveDownloadMode.ShortLengthOrLess
                If measurementDuration <= 1.0 Then
                    _pendingAutoDownload = True
                End If

            Case AutoWaveDownloadMode.MediumLengthOrLess
                If measurementDuration <= 5.0 Then
                    _pendingAutoDownload = True
                End If

            Case Else
                _pendingAutoDownload = True
        End Select
    End Sub

    ''' <summary>
    ''' Reads the first Duration item's data, and a measurement without one yields 0.0, which passes
    ''' every mode's limit. DirectCast requires the boxed data to be exactly a Double.
    ''' </summary>
    Private Shared Function GetMeasurementDuration(measurement As SingleMeasurement) As Double
        Dim item = measurement.MeasurementItemCollection.Items(ItemTypes.Duration).FirstOrDefault
        Dim value As Double = 0.0
        If item IsNot Nothing Then
            value = DirectCast(item.Result.Data, Double)
        End If
        Return value
    End Function

    ''' <summary>
    ''' With no raw id item the request carries -1. The state switches to Downloading before the
    ''' request and progress-display messages are sent.
    ''' </summary>
    Private Sub OnDownloadWave()
        Log.Log(LogLevel.Info, "Enter")

        Dim measurementId As Integer = -1
        If _currentMeasurementKlondikeId IsNot Nothing Then
            measurementId = CInt(_currentMeasurementKlondikeId.Result.Data)
        End If

        SetState(DownloadFullResolutionWaveUiState.Downloading)
        MessengerInstance.Send(New RequestFullResolutionWaveDownloadMessage(measurementId))
        MessengerInstance.Send(New ShowWaveDownloadProgressMessage)
    End Sub

    Private Function CanDownloadWave() As Boolean
        Return DownloadUICommandEnabled
    End Function

    ''' <summary>
    ''' Only asks for the cancel; Canceling lasts until a later device state message or Update
    ''' applies another state.
    ''' </summary>
    Private Sub OnCancelWaveDownload()
        SetState(DownloadFullResolutionWaveUiState.Canceling)
        MessengerInstance.Send(New RequestCancelFullResolutionWaveDownloadMessage())
    End Sub


    Private Sub OnKlondikeStateChangedMessage(msg As YukonStateChangedMessage)
        _lastKlondikeState = msg.Content
        ' A disconnect closes the progress display and switches a shown download state to Offline.
        If _lastKlondikeState = YukonState.Disconnected Then
            MessengerInstance.Send(New CloseWaveDownloadProgressMessage)
            ' Undefined and FullResolutionWaveIsMissing are kept, since neither offers a download.
            If _lastUiState <> DownloadFullResolutionWaveUiState.Undefined AndAlso _lastUiState <> DownloadFullResolutionWaveUiState.FullResolutionWaveIsMissing Then
                SetState(DownloadFullResolutionWaveUiState.Offline)
            End If
        Else
            ' A missing wave can't become downloadable, so connected states leave this state alone
            ' and only Update can move away from it.
            If _lastUiState = DownloadFullResolutionWaveUiState.FullResolutionWaveIsMissing Then
                Return
            End If

            UpdateFromKlondikeState(msg.Content)
        End If
    End Sub

    ''' <summary>
    ''' The checks run in order: idle first, then the download state, then any other online state
    ''' (treated as busy), and everything else counts as Offline. Only the idle branch can start a
    ''' pending auto-download, after DownloadAvailable has enabled the command.
    ''' </summary>
    Private Sub UpdateFromKlondikeState(state As YukonState)
        If YukonStateChecker.IsIdleState(state) Then
            SetState(DownloadFullResolutionWaveUiState.DownloadAvailable)
            HandleAutoDownload()
        ElseIf state = YukonState.DownloadingFullResolutionWave Then
            SetState(DownloadFullResolutionWaveUiState.Downloading)
        ElseIf YukonStateChecker.IsOnlineState(state) Then
            SetState(DownloadFullResolutionWaveUiState.DownloadNotAllowed)
        Else
            SetState(DownloadFullResolutionWaveUiState.Offline)
        End If
    End Sub

    Private Sub HandleAutoDownload()
        ' The flag is cleared before OnDownloadWave so a later idle state doesn't start a second
        ' download for the same measurement.
        If _pendingAutoDownload And IsOverlayVisible Then
            _pendingAutoDownload = False

            OnDownloadWave()
        End If
    End Sub

    ''' <summary>
    ''' Completion only closes the progress display; the panel's state changes with the next device
    ''' state or Update call.
    ''' </summary>
    Private Sub OnFullResolutionWaveAvailableMessage(msg As FullResolutionWaveAvailableMessage)
        MessengerInstance.Send(New CloseWaveDownloadProgressMessage)
    End Sub

    ''' <summary>
    ''' Progress is shown as received; SetState resets it to 0.0 in every state except Canceling.
    ''' </summary>
    Private Sub OnFullResolutionWaveDownloadProgressChangedMessage(msg As FullResolutionWaveDownloadProgressChangedMessage)
        DownloadProgress = msg.Content
    End Sub

    ''' <summary>
    ''' Undefined is the zero value, so it is also the initial value of _lastUiState.
    ''' </summary>
    Private Enum DownloadFullResolutionWaveUiState
        Undefined = 0
        Offline
        DownloadAvailable
        DownloadNotAllowed
        Downloading
        Canceling
        FullResolutionWaveIsMissing
    End Enum

    ''' <summary>
    ''' The overlay is visible only when one of the waves is a preview wave, and hiding it hides the
    ''' download command at once. A FullResolutionWaveIsMissing item takes precedence over device
    ''' state; otherwise the last device state is re-applied only while the overlay is visible. A
    ''' null or non-device measurement clears the id and resets the panel to Undefined.
    ''' </summary>
    Public Sub Update(hasWaves As Boolean, waveItems As MeasurementItemCollection, measurement As SingleMeasurement)
        IsOverlayVisible = IsCurrentWavePreviewWave(hasWaves, waveItems)
        If Not IsOverlayVisible Then
            DownloadUICommand.IsVisible = False
        End If

        If (measurement IsNot Nothing) AndAlso IsKlondikeMeasurement(measurement) Then
            _currentMeasurementKlondikeId = measurement.MeasurementItemCollection.Items(ItemTypes.NuggetRawId).FirstOrDefault
            If measurement.MeasurementItemCollection.Items(ItemTypes.FullResolutionWaveIsMissing).FirstOrDefault IsNot Nothing Then
                SetState(DownloadFullResolutionWaveUiState.FullResolutionWaveIsMissing)
            ElseIf IsOverlayVisible Then
                UpdateFromKlondikeState(_lastKlondikeState)
            End If
        Else
            _currentMeasurementKlondikeId = Nothing
            SetState(DownloadFullResolutionWaveUiState.Undefined)
        End If
    End Sub

    ''' <summary>
    ''' Returns True if any item's result is a ValueOfWave whose altered wave is a
    ''' NuggetPreviewWave. With hasWaves False the collection isn't read, and the loop keeps going
    ''' after a match.
    ''' </summary>
    Private Shared Function IsCurrentWavePreviewWave(hasWaves As Boolean, waveItems As MeasurementItemCollection) As Boolean
        Dim ret As Boolean = False
        If hasWaves Then
            For Each it In waveItems
                Dim valueWave = TryCast(it.Result, ValueOfWave)
                If valueWave IsNot Nothing Then
                    If valueWave.AlteredWave IsNot Nothing Then
                        If TypeOf valueWave.AlteredWave Is NuggetPreviewWave Then
                            ret = True
                        End If
                    End If
                End If
            Next
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Any one of the version, raw id or name item types is enough to count as a device
    ''' measurement.
    ''' </summary>
    Private Shared Function IsKlondikeMeasurement(measurement As SingleMeasurement) As Boolean
        Dim ret As Boolean = False
        If measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.NuggetVersion) OrElse measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.NuggetRawId) OrElse measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.NuggetName) Then
            ret = True
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Logs only on an actual change but re-applies the property values every time. Each state sets
    ''' the message text and enablement. Canceling keeps the download button's visibility and the
    ''' current progress, and only Downloading and Canceling touch the cancel command's visibility.
    ''' </summary>
    Private Sub SetState(state As DownloadFullResolutionWaveUiState)
        If _lastUiState <> state Then
            Log.Log(LogLevel.Info, Me.GetHashCode & "::Enter with {0}", state)
        End If

        _lastUiState = state

        Select Case state
            Case DownloadFullResolutionWaveUiState.Undefined
                MessageText = ""
                DownloadUICommand.IsVisible = False
                DownloadUICommandEnabled = False
                DownloadProgress = 0.0

            Case DownloadFullResolutionWaveUiState.Offline
                MessageText = "Connect to a device via Wi-Fi for downloading full resolution waves..."
                DownloadUICommand.IsVisible = True
                DownloadUICommandEnabled = False
                DownloadProgress = 0.0

            Case DownloadFullResolutionWaveUiState.DownloadAvailable
                MessageText = "Download full resolution wave from device via Wi-Fi."
                DownloadUICommand.IsVisible = True
                DownloadUICommandEnabled = True
                DownloadProgress = 0.0

            Case DownloadFullResolutionWaveUiState.DownloadNotAllowed
                MessageText = "Download is only possible while the device is not busy."
                DownloadUICommand.IsVisible = True
                DownloadUICommandEnabled = False
                DownloadProgress = 0.0

            Case DownloadFullResolutionWaveUiState.Downloading
                MessageText = "Download in progress..."
                DownloadUICommand.IsVisible = True
                DownloadUICommandEnabled = False
                CancelDownloadUICommand.IsVisible = True
                DownloadProgress = 0.0

            Case DownloadFullResolutionWaveUiState.Canceling
                MessageText = "Cancelling Download..."
                DownloadUICommandEnabled = False
                CancelDownloadUICommand.IsVisible = False

            Case DownloadFullResolutionWaveUiState.FullResolutionWaveIsMissing
                MessageText = "Wave wasn`t downloaded and isn`t available any more..."
                DownloadUICommand.IsVisible = False
                DownloadUICommandEnabled = False
                DownloadProgress = 0.0
        End Select
    End Sub

    Public ReadOnly Property CancelDownloadUICommand As UICommand

    Public ReadOnly Property DownloadUICommand As UICommand

    ''' <summary>
    ''' Private setters go through ViewModelBase.Set, which raises PropertyChanged only when the
    ''' value differs.
    ''' </summary>
    Public Property DownloadUICommandEnabled As Boolean
        Get
            Return _downloadUICommandEnabled
        End Get
        Private Set(value As Boolean)
            [Set](Of Boolean)(NameOf(DownloadUICommandEnabled), _downloadUICommandEnabled, value)
        End Set
    End Property

    Public Property IsOverlayVisible As Boolean
        Get
            Return _isOverlayVisible
        End Get
        Private Set(value As Boolean)
            [Set](Of Boolean)(NameOf(IsOverlayVisible), _isOverlayVisible, value)
        End Set
    End Property

    Public Property MessageText As String
        Get
            Return _messageText
        End Get
        Private Set(value As String)
            [Set](Of String)(NameOf(MessageText), _messageText, value)
        End Set
    End Property


    Public Property DownloadProgress As Double
        Get
            Return _downloadProgress
        End Get
        Private Set(value As Double)
            [Set](Of Double)(NameOf(DownloadProgress), _downloadProgress, value)
        End Set
    End Property

    ''' <summary>
    ''' Unregisters the same four handlers the constructor registered, then runs the base cleanup.
    ''' </summary>
    Public Overrides Sub Cleanup()
        MessengerInstance.Unregister(Of YukonStateChangedMessage)(Me, AddressOf OnKlondikeStateChangedMessage)
        MessengerInstance.Unregister(Of FullResolutionWaveAvailableMessage)(Me, AddressOf OnFullResolutionWaveAvailableMessage)
        MessengerInstance.Unregister(Of FullResolutionWaveDownloadProgressChangedMessage)(Me, AddressOf OnFullResolutionWaveDownloadProgressChangedMessage)
        MessengerInstance.Unregister(Of NewMeasurementFinishedMessage)(Me, AddressOf OnNewMeasurementFinishedMessage)

        MyBase.Cleanup()
    End Sub
End Class
