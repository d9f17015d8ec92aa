''' <summary>
''' Event data carrying one trigger source value for handlers.
''' </summary>
Public Class TriggerSourceEventArgs
    Inherits EventArgs

    Public Property TriggerSource As AccuGold.Definitions.TriggerSource

End Class
