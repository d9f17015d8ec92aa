' Drives the manual start and stop recording buttons from the device's state and trigger mode.
' State and trigger mode arrive as separate messenger notifications. Each handler combines the new
' value with the last stored value of the other and calls SetUiState. SetUiState looks up the pair
' in a fixed dictionary built in the constructor and falls back to NotAvailable for both buttons.
' The results are published as bindable properties and gate two RelayCommands, whose execution
' only sends a request message.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.Device

    Public Class KlondikeManualRecordingViewModel
        Inherits ViewModelBase

#Region "Public interface"
        Public Sub New()
            ' The map must be filled before the final SetUiState call below. The field
            ' initializers for the map and the Unknown defaults have already run at this point.
            BuildUiStateMap()
            _StartRecordingCommand = New RelayCommand(AddressOf OnStartRecording, AddressOf CanStartRecording)
            _StopRecordingCommand = New RelayCommand(AddressOf OnStopRecording, AddressOf CanStopRecording)
            MyBase.MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnKlondikeStateChangedMessage)
            MyBase.MessengerInstance.Register(Of YukonTriggerModeChangedMessage)(Me, AddressOf OnKlondikeTriggerModeChangedMessage)
            ' With state and mode both Unknown the lookup misses, so both buttons start
            ' NotAvailable and both commands report that they cannot execute.
            SetUiState(_klondikeState, _klondikeTriggerMode)
        End Sub

        ''' <summary>
        ''' Only Manual trigger mode has entries, so in any other mode both commands are
        ''' NotAvailable. Start is Enabled only in Prepared, Ready and CalibrationReady, and Stop
        ''' only in Recording and Measuring (the Yukon device's states). Dictionary.Add throws on a repeated key, so each combination may appear once.
        ''' </summary>
        Private Sub BuildUiStateMap()
            _uiStateMap.Add(New CombinedKlondikeState(YukonState.Charging, YukonTriggerMode.Manual),
                        New UiState(ManualStartRecordingState.Disabled, ManualStopRecordingState.NotAvailable))
            _uiStateMap.Add(New CombinedKlondikeState(YukonState.ChargerConnected, YukonTriggerMode.Manual),
                        New UiState(ManualStartRecordingState.Disabled, ManualStopRecordingState.NotAvailable))
            _uiStateMap.Add(New CombinedKlondikeState(YukonState.Standby, YukonTriggerMode.Manual),
                        New UiState(ManualStartRecordingState.Disabled, ManualStopRecordingState.NotAvailable))

            _uiStateMap.Add(New CombinedKlondikeState(YukonState.Prepared, YukonTriggerMode.Manual),
                        New UiState(ManualStartRecordingState.Enabled, ManualStopRecordingState.NotAvailable))
            _uiStateMap.Add(New CombinedKlondikeState(YukonState.Recording, YukonTriggerMode.Manual),
                        New UiState(ManualStartRecordingState.NotAvailable, ManualStopRecordingState.Enabled))
            _uiStateMap.Add(New CombinedKlondikeState(YukonState.Ready, YukonTriggerMode.Manual),
                        New UiState(ManualStartRecordingState.Enabled, ManualStopRecordingState.NotAvailable))
            _uiStateMap.Add(New CombinedKlondikeState(YukonState.Measuring, YukonTriggerMode.Manual),
                        New UiState(ManualStartRecordingState.NotAvailable, ManualStopRecordingState.Enabled))

            _uiStateMap.Add(New CombinedKlondikeState(YukonState.RecordingTerminated, YukonTriggerMode.Manual),
                        New UiState(ManualStartRecordingState.Disabled, ManualStopRecordingState.NotAvailable))
            _uiStateMap.Add(New CombinedKlondikeState(YukonState.DischargeTerminated, YukonTriggerMode.Manual),
                        New UiState(ManualStartRecordingState.Disabled, ManualStopRecordingState.NotAvailable))
            _uiStateMap.Add(New CombinedKlondikeState(YukonState.ActivationTerminated, YukonTriggerMode.Manual),
                        New UiState(ManualStartRecordingState.Disabled, ManualStopRecordingState.NotAvailable))

            _uiStateMap.Add(New CombinedKlondikeState(YukonState.CalibrationReady, YukonTriggerMode.Manual),
                            New UiState(ManualStartRecordingState.Enabled, ManualStopRecordingState.NotAvailable))
        End Sub

#End Region

#Region "Start recording"
        ''' <summary>
        ''' ReadOnly auto-property whose backing field _StartRecordingCommand is assigned in New.
        ''' </summary>
        Public ReadOnly Property StartRecordingCommand As RelayCommand

        Private Sub OnStartRecording()
            ' Only sends a request. Nothing here changes the button states, which move only
            ' through SetUiState.
            MyBase.MessengerInstance.Send(New RequestManualStartRecordingMessage())
        End Sub

        ''' <summary>
        ''' Disabled and NotAvailable both make the command unexecutable. They differ only in the
        ''' value exposed through StartRecordingState.
        ''' </summary>
        Private Function CanStartRecording() As Boolean
            Return (_startRecordingState = ManualStartRecordingState.Enabled)
        End Function
#End Region

#Region "Stop recording"
        Public ReadOnly Property StopRecordingCommand As RelayCommand

        Private Sub OnStopRecording()
            MyBase.MessengerInstance.Send(New RequestManualStopRecordingMessage())
        End Sub

        Private Function CanStopRecording() As Boolean
            Return (_stopRecordingState = ManualStopRecordingState.Enabled)
        End Function
#End Region

#Region "Listen to klondike state and trigger mode changes"
        ''' <summary>
        ''' Last known values, kept so that a message carrying one half can be combined with the
        ''' other half. Both start as Unknown, which has no map entry.
        ''' </summary>
        Private _klondikeTriggerMode As YukonTriggerMode = YukonTriggerMode.Unknown
        Private _klondikeState As YukonState = YukonState.Unknown

        Private Sub OnKlondikeStateChangedMessage(msg As YukonStateChangedMessage)
            SetUiState(msg.Content, _klondikeTriggerMode)
        End Sub

        ''' <summary>
        ''' Example: in Manual mode with state Recording, Stop is Enabled. If the mode then changes
        ''' to anything but Manual, the pair misses the map and both buttons become NotAvailable
        ''' while the state stays Recording.
        ''' </summary>
        Private Sub OnKlondikeTriggerModeChangedMessage(msg As YukonTriggerModeChangedMessage)
            SetUiState(_klondikeState, msg.Content)
        End Sub
#End Region

#Region "Enabled/Disabled state"
        Private _startRecordingState As ManualStartRecordingState
        Private _stopRecordingState As ManualStopRecordingState

        Public Property StartRecordingState As ManualStartRecordingState
            Get
                Return _startRecordingState
            End Get
            Private Set(value As ManualStartRecordingState)
                _startRecordingState = value
                RaisePropertyChanged("StartRecordingState")
            End Set
        End Property

        Public Property StopRecordingState As ManualStopRecordingState
            Get
                Return _stopRecordingState
            End Get
            Private Set(value As ManualStopRecordingState)
                _stopRecordingState = value
                RaisePropertyChanged("StopRecordingState")
            End Set
        End Property

#End Region

#Region "Klondike state to UI-state map"
        ''' <summary>
        ''' Dictionary key pairing a state with a trigger mode.
        ''' </summary>
        Private Class CombinedKlondikeState
            Public KlondikeTriggerMode As YukonTriggerMode
            Public KlondikeState As YukonState

            Public Sub New(state As YukonState, triggerMode As YukonTriggerMode)
                KlondikeState = state
                KlondikeTriggerMode = triggerMode
            End Sub

            ''' <summary>
            ''' Without this override and GetHashCode, lookups would use reference equality, and the
            ''' freshly built key in SetUiState would never match a map entry.
            ''' </summary>
            Public Overrides Function Equals(obj As Object) As Boolean
                Dim isEqual = False
                If TypeOf obj Is CombinedKlondikeState Then
                    Dim other = CType(obj, CombinedKlondikeState)
                    If (other.KlondikeState = KlondikeState) AndAlso (other.KlondikeTriggerMode = KlondikeTriggerMode) Then
                        isEqual = True
                    End If
                End If
                Return isEqual
            End Function

            ''' <summary>
            ''' Equal pairs give equal hashes, as Dictionary requires. XOR lets different pairs
            ''' collide, which only costs lookup speed.
            ''' </summary>
            Public Overrides Function GetHashCode() As Integer
                Return KlondikeTriggerMode.GetHashCode() Xor KlondikeState.GetHashCode()
            End Function
        End Class

        Private Class UiState
            Public StartRecordingState As ManualStartRecordingState
            Public StopRecordingState As ManualStopRecordingState

            Public Sub New(startState As ManualStartRecordingState, stopState As ManualStopRecordingState)
                StartRecordingState = startState
                StopRecordingState = stopState
            End Sub
        End Class

        ''' <summary>
        ''' Filled once by BuildUiStateMap and only read afterwards.
        ''' </summary>
        Private ReadOnly _uiStateMap As New Dictionary(Of CombinedKlondikeState, UiState)

        ''' <summary>
        ''' Public, so outside callers can also set both values. The stored state and mode are
        ''' overwritten before the lookup, so later single-value messages combine with them.
        ''' </summary>
        Public Sub SetUiState(state As YukonState, triggerMode As YukonTriggerMode)
            _klondikeState = state
            _klondikeTriggerMode = triggerMode
            Dim combined As New CombinedKlondikeState(state, triggerMode)
            ' Default for any pair with no entry. This covers every trigger mode other than Manual
            ' and every Manual state not listed.
            Dim newUiState As UiState = New UiState(ManualStartRecordingState.NotAvailable, ManualStopRecordingState.NotAvailable)
            If _uiStateMap.ContainsKey(combined) Then
                newUiState = _uiStateMap(combined)
            End If
            ' The setters raise PropertyChanged even when the value is unchanged.
            StartRecordingState = newUiState.StartRecordingState
            StopRecordingState = newUiState.StopRecordingState
            ' Must follow the assignments above, because CanStartRecording and CanStopRecording
            ' read the fields just set, and listeners re-query them on this event.
            StartRecordingCommand.RaiseCanExecuteChanged()
            StopRecordingCommand.RaiseCanExecuteChanged()
        End Sub

#End Region

        ''' <summary>
        ''' Unregisters with the same handler delegates used in New, then lets the base class finish
        ''' its cleanup.
        ''' </summary>
        Public Overrides Sub Cleanup()
            MyBase.MessengerInstance.Unregister(Of YukonStateChangedMessage)(Me, AddressOf OnKlondikeStateChangedMessage)
            MyBase.MessengerInstance.Unregister(Of YukonTriggerModeChangedMessage)(Me, AddressOf OnKlondikeTriggerModeChangedMessage)
            MyBase.Cleanup()
        End Sub
    End Class

End Namespace
