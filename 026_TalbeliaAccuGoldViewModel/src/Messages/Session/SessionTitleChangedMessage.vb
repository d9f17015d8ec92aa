' Empty plain class with no base type or members.
Imports Obdedex.MeasurementFramework
Namespace Messages.Session

    Public Class SessionTitleChangedMessage

    End Class
End Namespace
