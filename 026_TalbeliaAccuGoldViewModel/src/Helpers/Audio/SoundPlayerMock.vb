' Stands in for a real sound player by recording each interface call instead of performing it.
' Load, Play, PlayLooping and Stop each set a flag that stays True once set. Load also keeps the
' last stream it was given, so a caller can inspect which calls reached the player and which
' resource it received. Dispose only marks the mock as disposed.
Imports System.IO

Namespace Helpers.Audio
Public Class SoundPlayerMock
  Implements IPlayASound

  Private _loadWasCalled As Boolean = False
  Private _stopWasCalled As Boolean
  Private _playWasCalled As Boolean
  Private _playLoopingWasCalled As Boolean
  Private _stream As Stream = Nothing
  Private _isDisposed As Boolean

  Public ReadOnly Property LoadWasCalled As Boolean
    Get
      Return _loadWasCalled
    End Get
  End Property

  Public ReadOnly Property StopWasCalled As Boolean
    Get
      Return _stopWasCalled
    End Get
  End Property

  Public ReadOnly Property PlayWasCalled As Boolean
    Get
      Return _playWasCalled
    End Get
  End Property

  Public ReadOnly Property PlayLoopingWasCalled As Boolean
    Get
      Return _playLoopingWasCalled
    End Get
  End Property

  Public ReadOnly Property Stream As Stream
    Get
      Return _stream
    End Get
  End Property

  Public Sub Load(ByVal stream As Stream) Implements IPlayASound.Load
    _loadWasCalled = True
    ' Keeps the stream exactly as passed, including Nothing when the resource lookup produced
    ' none, so assertions can check it.
    _stream = stream
  End Sub

  Public Sub Play() Implements IPlayASound.Play
    _playWasCalled = True
  End Sub

  Public Sub PlayLooping() Implements IPlayASound.PlayLooping
    _playLoopingWasCalled = True
  End Sub

  Public Sub [Stop]() Implements IPlayASound.Stop
    _stopWasCalled = True
  End Sub

  Public ReadOnly Property IsDisposed As Boolean
    Get
      Return _isDisposed
    End Get
  End Property

  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me._isDisposed Then
      If disposing Then
      End If
    End If
    Me._isDisposed = True
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
End Class
End Namespace
