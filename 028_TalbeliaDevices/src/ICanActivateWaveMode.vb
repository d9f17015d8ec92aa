Imports System.ComponentModel

''' <summary>
''' Provides a mechanisim for devices to provide a means of turning on wave capture or other expensive 
''' operations that the device might have to preform if the operation is not needed.
''' </summary>
Public Interface ICanActivateWaveMode

    ReadOnly Property IsIonChamberWaveModeSupported As Boolean
    Property IsIonChamberWaveModeEnabled As Boolean

    ''' <summary>
    ''' Raised when the device resets wave mode itself. The args carry the resulting enabled
    ''' state so listeners can update.
    ''' </summary>
    Event WaveModeWasReset As EventHandler(Of WaveModeEventArgs)
End Interface

''' <summary>
''' A mechanism to pass the is wave mode enabled during a wave mode reset event.
''' </summary>
Public Class WaveModeEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' The value is fixed here; handlers can only read it.
    ''' </summary>
    Public Sub New(theWaveModeEnabledValue As Boolean)
        IsWaveModeEnabled = theWaveModeEnabledValue
    End Sub
    Public ReadOnly Property IsWaveModeEnabled As Boolean
End Class
