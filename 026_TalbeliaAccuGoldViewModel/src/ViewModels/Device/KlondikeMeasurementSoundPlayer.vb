' Plays audio cues for device state changes. Each state message is looked up in the shared
' KlondikeUiStateMapFactory map. The sound kind found there selects one IPlayMeasurementSounds
' method, and states mapped to NoSound play nothing.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Helpers.Audio
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.Device

    Public Class KlondikeMeasurementSoundPlayer
        Private ReadOnly _audioPlayer As IPlayMeasurementSounds
        ''' <summary>
        ''' Remembers the previous state so that a repeated message of the same state stays silent.
        ''' </summary>
        Private _lastState As YukonState

        ''' <summary>
        ''' Registers on the static default messenger, not on an injected one, so each instance
        ''' receives every state message while it is registered.
        ''' </summary>
        Public Sub New(audioPlayer As IPlayMeasurementSounds)
            _audioPlayer = audioPlayer
            Messenger.Default.Register(Of YukonStateChangedMessage)(Me, AddressOf OnKlondikeStateChanged)
        End Sub

        Private Sub OnKlondikeStateChanged(msg As YukonStateChangedMessage)
            Dim state As YukonState = msg.Content
            ' The map decides the sound for each state; this class adds only the repeat check.
            Dim uiState As KlondikeUiState = KlondikeUiStateMapFactory.Default.Item(state)
            If uiState.MeasurementStateSound <> MeasurementStateSound.NoSound Then
                If _lastState <> state Then 'avoid multiple executions because state is sent several times in sequence
                    If uiState.MeasurementStateSound = MeasurementStateSound.ConnectSound Then
                        _audioPlayer.PlayConnectedSound()
                    ElseIf uiState.MeasurementStateSound = MeasurementStateSound.MeasurementReadySound Then
                        _audioPlayer.PlayMeasurementReadySound()
                    ElseIf uiState.MeasurementStateSound = MeasurementStateSound.MeasurementStartedSound Then
                        _audioPlayer.PlayMeasurementStartedSound()
                    ElseIf uiState.MeasurementStateSound = MeasurementStateSound.MeasurementEndedSound Then
                        _audioPlayer.PlayMeasurementEndedSound()
                    ElseIf uiState.MeasurementStateSound = MeasurementStateSound.CachedMeasurementSound Then
                        _audioPlayer.PlayCachedMeasurementSound()
                    ElseIf uiState.MeasurementStateSound = MeasurementStateSound.HintSound Then
                        _audioPlayer.PlayHintSound()
                    ElseIf uiState.MeasurementStateSound = MeasurementStateSound.ErrorSound Then
                        _audioPlayer.PlayErrorSound()
                    End If
                End If
            End If
            ' Updated for every message, including silent ones. Given that state A has a sound,
            ' the sequence A, A, B, A plays A's sound on the first and fourth messages only.
            _lastState = state
        End Sub
    End Class

End Namespace
