' Two GenericMessage(Of String) types with identical shape, each carrying a file name. Only their
' distinct types tell opened apart from saved.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class SessionOpenedMessage
        Inherits GenericMessage(Of String)

        Public Sub New(filename As String)
            MyBase.New(filename)
        End Sub
    End Class

    Public Class SessionSavedMessage
        Inherits GenericMessage(Of String)

        Public Sub New(filename As String)
            MyBase.New(filename)
        End Sub
    End Class
End Namespace
