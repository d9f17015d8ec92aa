' Empty plain class, not a MessageBase; its type is the message.
Imports Obdedex.MeasurementFramework.Measurement


Namespace Messages
    Public Class ProfileLibraryImportFinishedMessage

    End Class
End Namespace
