''' <summary>
''' Event data telling handlers whether wave mode is enabled.
''' </summary>
Public Class WaveModeEventArgs
    Inherits EventArgs

    Public Property IsWaveModeEnabled As Boolean

End Class
