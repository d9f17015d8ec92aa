' Immutable messenger payload whose single Boolean, set only by the constructor, tells recipients
' which way a touch library version mismatch goes.
Namespace Messages

    Public Class TouchLibraryVersionMismatchMessage
        Inherits GalaSoft.MvvmLight.Messaging.MessageBase

        Public ReadOnly Property TouchVersionOlder As Boolean

        Public Sub New(ByVal touchVersionOlder As Boolean)
            MyBase.New()
            Me.TouchVersionOlder = touchVersionOlder
        End Sub
    End Class

End Namespace
