' GenericMessage carrying one Guid as Content, forwarded unchanged to the base constructor.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class DeleteJournalSessionMessage
        Inherits GenericMessage(Of Guid)

        Public Sub New(content As Guid)
            MyBase.New(content)
        End Sub
    End Class

End Namespace
