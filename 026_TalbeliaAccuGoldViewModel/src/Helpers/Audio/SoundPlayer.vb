Imports System.IO

Namespace Helpers.Audio
''' <summary>
''' Thin pass-through to System.Media.SoundPlayer behind IPlayASound; it adds no logic of its own.
''' </summary>
Public Class SoundPlayer
  ' Wrapper for SoundPlayer because we do not want to test it.
  Implements IPlayASound

  Private ReadOnly _soundplayer As New System.Media.SoundPlayer

  Private _isDisposed As Boolean

  Public Sub Play() Implements IPlayASound.Play
    _soundplayer.Play()
  End Sub

  Public Sub PlayLooping() Implements IPlayASound.PlayLooping
    ' Repeats until Stop or Dispose is called.
    _soundplayer.PlayLooping()
  End Sub

  Public Sub [Stop]() Implements IPlayASound.Stop
    _soundplayer.Stop()
  End Sub

  Public Sub Load(ByVal stream As Stream) Implements IPlayASound.Load
    _soundplayer.Stream = stream
    _soundplayer.Load()
  End Sub

  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not _isDisposed Then
      If disposing Then
        ' Stopped before disposal so a looping sound ends here.
        _soundplayer.Stop()
        _soundplayer.Dispose()
      End If
    End If
    ' A second Dispose call does nothing.
    _isDisposed = True
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
End Class
End Namespace
