' Disposable player with one method per measurement event sound: connect, hint, error, cached
' measurement, and measurement ready, started and ended.
Imports System

Namespace Helpers.Audio
Public Interface IPlayMeasurementSounds
    Inherits IDisposable

    Overloads Sub PlayConnectedSound()
    Overloads Sub PlayHintSound()
    Overloads Sub PlayErrorSound()
    Sub PlayCachedMeasurementSound()
    Sub PlayMeasurementStartedSound()
    Sub PlayMeasurementEndedSound()
    Sub PlayMeasurementReadySound()
End Interface

End Namespace
