Imports System.IO
Imports System.Media

''' <summary>
''' A class wrapper for SoundPlayer to implement ISoundPlayer
''' </summary>
Public Class SoundPlayer
    Implements ISoundPlayer, IDisposable

#Region "Fields"
    Private _isDisposed As Boolean
    Private ReadOnly _soundplayer As System.Media.SoundPlayer
#End Region


#Region "Constructors"
    Public Sub New()
        _soundplayer = New System.Media.SoundPlayer()
    End Sub
#End Region


#Region "Methods"
    ' Playing the sound
    Public Sub Play() Implements ISoundPlayer.Play
        ' Plays on a separate thread and loads the sound first if it is not loaded yet.
        _soundplayer.Play()
    End Sub

    ' Playing the sound and loop it.
    Public Sub PlayLooping() Implements ISoundPlayer.PlayLooping
        ' Repeats until Stop is called.
        _soundplayer.PlayLooping()
    End Sub

    ' Stopping the sound
    Public Sub [Stop]() Implements ISoundPlayer.Stop
        _soundplayer.Stop()
    End Sub

    ' Loading the sound
    Public Sub Load() Implements ISoundPlayer.Load
        _soundplayer.Load()
    End Sub

    ' Get and set the stream of sounds.
    Public Property Stream() As Stream Implements ISoundPlayer.Stream
        Get
            Return _soundplayer.Stream
        End Get
        Set(value As Stream)
            _soundplayer.Stream = value
        End Set
    End Property


#End Region

#Region "IDisposable"

    ''' <summary>
    ''' The wrapped player is disposed only on an explicit Dispose, and later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _isDisposed Then

            If disposing Then
                _soundplayer.Dispose()
            End If

        End If
        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
