' Loads four embedded WAV resources into separate sound players and offers one play method for
' each device event. Both constructors fill the four player fields and then call InitSoundPlayers,
' so injected players also get their Stream set and loaded before any play call. Only the
' stabilization sound loops, and StopPlayingSound ends that loop. Disposal releases the four
' players once, guarded by a flag.
Imports System.IO
Imports System.Media
Imports System.Reflection
Public Class AudioPlayer
    Implements IDisposable
    ''' <summary>
    ''' Bare file names; GetStreamToResource prefixes each with the executing assembly's name and a
    ''' dot to form the manifest resource name.
    ''' </summary>
    Private Const SoundLocationStabilizing As String = "DeviceStabilization.wav"
    Private Const SoundLocationMeasurementStarted As String = "DeviceMeasurementStarted.wav"
    Private Const SoundLocationMeasurementEnded As String = "DeviceMeasurementEnded.wav"
    Private Const SoundLocationError As String = "DeviceError.wav"
    Private ReadOnly _deviceStabilizationSoundPlayer As ISoundPlayer
    Private ReadOnly _deviceMeasurementStartedSoundPlayer As ISoundPlayer
    Private ReadOnly _deviceMeasurementEndedSoundPlayer As ISoundPlayer
    Private ReadOnly _deviceErrorSoundPlayer As ISoundPlayer

    Private _isDisposed As Boolean

    Public Sub New()
        _deviceStabilizationSoundPlayer = New SoundPlayer
        _deviceMeasurementStartedSoundPlayer = New SoundPlayer
        _deviceMeasurementEndedSoundPlayer = New SoundPlayer
        _deviceErrorSoundPlayer = New SoundPlayer
        InitSoundPlayers()
    End Sub

    ''' <summary>
    ''' Each injected player must be non-null, because InitSoundPlayers sets its Stream and calls
    ''' Load right away.
    ''' </summary>
    Public Sub New(stabilizationSoundPlayer As ISoundPlayer, measurementStartedSoundPlayer As ISoundPlayer, measurementEndedSoundPlayer As ISoundPlayer, errorSoundPlayer As ISoundPlayer)
        Me._deviceStabilizationSoundPlayer = stabilizationSoundPlayer
        Me._deviceMeasurementStartedSoundPlayer = measurementStartedSoundPlayer
        Me._deviceMeasurementEndedSoundPlayer = measurementEndedSoundPlayer
        Me._deviceErrorSoundPlayer = errorSoundPlayer
        InitSoundPlayers()
    End Sub

    ''' <summary>
    ''' Loading every stream up front means the later Play calls do not first have to read the WAV
    ''' data.
    ''' </summary>
    Private Sub InitSoundPlayers()
        _deviceStabilizationSoundPlayer.Stream = GetStreamToResource(SoundLocationStabilizing)
        _deviceStabilizationSoundPlayer.Load()
        _deviceMeasurementStartedSoundPlayer.Stream = GetStreamToResource(SoundLocationMeasurementStarted)
        _deviceMeasurementStartedSoundPlayer.Load()
        _deviceMeasurementEndedSoundPlayer.Stream = GetStreamToResource(SoundLocationMeasurementEnded)
        _deviceMeasurementEndedSoundPlayer.Load()
        _deviceErrorSoundPlayer.Stream = GetStreamToResource(SoundLocationError)
        _deviceErrorSoundPlayer.Load()
    End Sub

    ''' <summary>
    ''' Returns Nothing if the resource name is not found or the lookup throws, because the
    ''' exception is swallowed.
    ''' </summary>
    Private Shared Function GetStreamToResource(fileName As String) As Stream
        Dim soundStream As Stream = Nothing
        Try
            ' Doesn't work from a test runner
            ' "Assembly.GetCallingAssembly()" does not account for IL weaving. As a result we were always retrieving
            ' Obdedex.ViewModel as the calling assembly even if the method was inlined in any other assembly
            Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()
            soundStream = executingAssembly.GetManifestResourceStream(executingAssembly.GetName().Name & "." & fileName)
        Catch ex As Exception
        End Try
        Return soundStream
    End Function

    Public Sub PlayErrorSound()
        _deviceErrorSoundPlayer.Play()
    End Sub

    Public Sub PlayLoopStabilizingSound()
        ' PlayLooping repeats the sound until StopPlayingSound calls Stop on this same player.
        _deviceStabilizationSoundPlayer.PlayLooping()
    End Sub

    ''' <summary>
    ''' Acts only on the stabilization player; the one-shot sounds of the other three players are
    ''' left to finish.
    ''' </summary>
    Public Sub StopPlayingSound()
        _deviceStabilizationSoundPlayer.Stop()
    End Sub

    Public Sub PlayMeasurementStartedSound()
        _deviceMeasurementStartedSoundPlayer.Play()
    End Sub

    Public Sub PlayMeasurementEndedSound()
        _deviceMeasurementEndedSoundPlayer.Play()
    End Sub

    ''' <summary>
    ''' With disposing False, the players are not touched. The flag is set in both cases, so later
    ''' calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                _deviceErrorSoundPlayer.Dispose()
                _deviceMeasurementEndedSoundPlayer.Dispose()
                _deviceMeasurementStartedSoundPlayer.Dispose()
                _deviceStabilizationSoundPlayer.Dispose()
            End If
        End If
        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
