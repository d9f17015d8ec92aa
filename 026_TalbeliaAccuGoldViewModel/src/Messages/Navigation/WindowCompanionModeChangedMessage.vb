' GenericMessage carrying a single Boolean, passed in as isSnapped, as Content through the base
' constructor.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class WindowCompanionModeChangedMessage
        Inherits GenericMessage(Of Boolean)
        Public Sub New(isSnapped As Boolean)
            MyBase.New(isSnapped)
        End Sub
    End Class
End Namespace
