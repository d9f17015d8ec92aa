' Carries whether units appear in cells; CBool turns Nothing into False and throws
' InvalidCastException for unconvertible objects.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class UpdateUnitSettingsMessage : inherits GenericMessage(Of Boolean)
    Public Sub New(includeUnitInCell As Object)
        MyBase.New(CBool(includeUnitInCell))
    End Sub
End Class
End Namespace
