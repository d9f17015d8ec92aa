' Gives each measurement event its own sound by holding seven players, one per event, each loaded
' at construction from a wave file embedded in the assembly. The constructors chain together. The
' parameterless one builds a factory for the real player wrapper. The factory constructor asks
' that factory for seven fresh players. The seven-player constructor stores them and loads every
' sound before any Play call can happen. Each public Play method forwards to its own player, so
' one event's sound never replaces another's loaded stream. Disposing releases all seven players
' once, and later Dispose calls do nothing.
Namespace Helpers.Audio
Public Class MeasurementSoundPlayer
  ' Wrapper to hold all necessary instances
  Implements IPlayMeasurementSounds

  ''' <summary>
  ''' Each name is appended to a fixed namespace prefix in GetStreamToResource, so renaming a file
  ''' here requires renaming the embedded resource to match.
  ''' </summary>
  Private Const SoundLocationConnected As String = "Du.wav"
  Private Const SoundLocationMeasurementReady As String = "DuDu.wav"
  Private Const SoundLocationMeasurementStarted As String = "DuDi.wav"
  Private Const SoundLocationMeasurementEnded As String = "DiDu.wav"
  Private Const SoundLocationCachedMeasurement As String = "DuDiDu.wav"
  Private Const SoundLocationError As String = "BeepBeep.wav"
  Private Const SoundLocationHint As String = "BeepBeepBeepBeep.wav"

  ''' <summary>
  ''' One player per sound, assigned only in the constructor, so each keeps its loaded stream for
  ''' the object's lifetime.
  ''' </summary>
  Private ReadOnly _connectedSoundPlayer As IPlayASound
  Private ReadOnly _measurementReadySoundPlayer As IPlayASound
  Private ReadOnly _measurementStartedSoundPlayer As IPlayASound
  Private ReadOnly _measurementEndedSoundPlayer As IPlayASound
  Private ReadOnly _cachedMeasurementSoundPlayer As IPlayASound
  Private ReadOnly _errorSoundPlayer As IPlayASound
  Private ReadOnly _hintSoundPlayer As IPlayASound

  Private _isDisposed As Boolean

  ''' <summary>
  ''' CreateNew is called seven times in the parameter order of the seven-player constructor. Each
  ''' call must yield a separate instance, because every player gets its own Load in
  ''' InitSoundPlayers.
  ''' </summary>
  Public Sub New(ByVal soundPlayerFactory As SoundPlayerFactory)
    Me.New(soundPlayerFactory.CreateNew(),
           soundPlayerFactory.CreateNew(),
           soundPlayerFactory.CreateNew(),
           soundPlayerFactory.CreateNew(),
           soundPlayerFactory.CreateNew(),
           soundPlayerFactory.CreateNew(),
           soundPlayerFactory.CreateNew())
  End Sub

  Public Sub New()
    ' Uses the generic factory with the System.Media wrapper, so this constructor gets real
    ' playback. The other constructors accept any IPlayASound, such as SoundPlayerMock.
    Me.New(New SoundPlayerFactory(Of Audio.SoundPlayer))
  End Sub

  Public Sub New(ByVal connectedSoundPlayer As IPlayASound,
                 ByVal measurementReadySoundPlayer As IPlayASound,
                 ByVal measurementStartedSoundPlayer As IPlayASound,
                 ByVal measurementEndedSoundPlayer As IPlayASound,
                 ByVal cachedMeasurementSoundPlayer As IPlayASound,
                 ByVal errorSoundPlayer As IPlayASound,
                 ByVal hintSoundPlayer As IPlayASound)
    _connectedSoundPlayer = connectedSoundPlayer
    _measurementReadySoundPlayer = measurementReadySoundPlayer
    _measurementStartedSoundPlayer = measurementStartedSoundPlayer
    _measurementEndedSoundPlayer = measurementEndedSoundPlayer
    _cachedMeasurementSoundPlayer = cachedMeasurementSoundPlayer
    _errorSoundPlayer = errorSoundPlayer
    _hintSoundPlayer = hintSoundPlayer

    ' Loading happens eagerly here, so sounds are ready before the first Play. With mock players,
    ' LoadWasCalled and Stream can be checked right after construction.
    InitSoundPlayers()
  End Sub

  ''' <summary>
  ''' Each player is paired with its own constant; a mismatched pair would make an event play the
  ''' wrong sound.
  ''' </summary>
  Private Sub InitSoundPlayers()
    _connectedSoundPlayer.Load(GetStreamToResource(SoundLocationConnected))
    _measurementReadySoundPlayer.Load(GetStreamToResource(SoundLocationMeasurementReady))
    _measurementStartedSoundPlayer.Load(GetStreamToResource(SoundLocationMeasurementStarted))
    _measurementEndedSoundPlayer.Load(GetStreamToResource(SoundLocationMeasurementEnded))
    _cachedMeasurementSoundPlayer.Load(GetStreamToResource(SoundLocationCachedMeasurement))
    _errorSoundPlayer.Load(GetStreamToResource(SoundLocationError))
    _hintSoundPlayer.Load(GetStreamToResource(SoundLocationHint))
  End Sub

  ''' <summary>
  ''' The resource name is the fixed prefix plus the file name, e.g. "Du.wav" becomes
  ''' "Talbelia.AccuGold.ViewModel.Du.wav". A missing resource or an exception yields Nothing, which
  ''' is still passed to Load.
  ''' </summary>
  Private Shared Function GetStreamToResource(ByVal fileName As String) As IO.Stream
    Dim stream As IO.Stream = Nothing
    Try
      stream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Talbelia.AccuGold.ViewModel." & fileName)
    Catch ex As Exception
      Console.WriteLine("Error while loading sound: " & ex.ToString())
    End Try
    Return stream
  End Function

  Public Sub PlayConnectedSound() Implements IPlayMeasurementSounds.PlayConnectedSound
    ' The Play methods forward directly, so no resource lookup happens at play time.
    _connectedSoundPlayer.Play()
  End Sub

  Public Sub PlayErrorSound() Implements IPlayMeasurementSounds.PlayErrorSound
    _errorSoundPlayer.Play()
  End Sub

  Public Sub PlayHintSound() Implements IPlayMeasurementSounds.PlayHintSound
    _hintSoundPlayer.Play()
  End Sub

  Public Sub PlayMeasurementReadySound() Implements IPlayMeasurementSounds.PlayMeasurementReadySound
    _measurementReadySoundPlayer.Play()
  End Sub

  Public Sub PlayMeasurementStartedSound() Implements IPlayMeasurementSounds.PlayMeasurementStartedSound
    _measurementStartedSoundPlayer.Play()
  End Sub

  Public Sub PlayMeasurementEndedSound() Implements IPlayMeasurementSounds.PlayMeasurementEndedSound
    _measurementEndedSoundPlayer.Play()
  End Sub

  Public Sub PlayCachedMeasurementSound() Implements IPlayMeasurementSounds.PlayCachedMeasurementSound
    _cachedMeasurementSoundPlayer.Play()
  End Sub

  ''' <summary>
  ''' The flag makes repeated calls harmless: only a first call with disposing True disposes the
  ''' players.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not _isDisposed Then
      If disposing Then
        _connectedSoundPlayer.Dispose()
        _hintSoundPlayer.Dispose()
        _errorSoundPlayer.Dispose()
        _cachedMeasurementSoundPlayer.Dispose()
        _measurementEndedSoundPlayer.Dispose()
        _measurementStartedSoundPlayer.Dispose()
        _measurementReadySoundPlayer.Dispose()
      End If
    End If
    _isDisposed = True
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    ' Tells the garbage collector not to finalize this object, because its cleanup has already
    ' run.
    GC.SuppressFinalize(Me)
  End Sub
End Class
End Namespace
