' MessageBase carrying a writable PinSettings flag, set at construction or changed afterwards.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowManualSettingsMessage
        Inherits MessageBase
        Public Sub New()
            ' The parameterless form chains to the other constructor, so PinSettings defaults to
            ' False.
            Me.New(pinSettings:=False)
        End Sub

        Public Sub New(pinSettings As Boolean)
            Me.PinSettings = pinSettings
        End Sub
        Public Property PinSettings As Boolean
    End Class
End Namespace
