' A disposable sound player that loads audio from a stream and plays it once or looping, or stops
' it.
Imports System.IO

Public Interface ISoundPlayer
    Inherits IDisposable

    Property Stream As Stream
    Sub Play()
    Sub PlayLooping()
    Sub [Stop]()
    Sub Load()

End Interface
