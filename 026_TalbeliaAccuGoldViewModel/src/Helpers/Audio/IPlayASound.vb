' A disposable sound player that loads audio from a stream, then plays it once or looping, or
' stops it.
Imports System

Namespace Helpers.Audio
Public Interface IPlayASound
    Inherits IDisposable

    Sub Play()
    Sub PlayLooping()
    Sub [Stop]()
    Sub Load(ByVal stream As IO.Stream)
End Interface
End Namespace
