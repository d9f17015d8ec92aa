' Request and response pair: the request carries an Action(Of JournalSession) as Content, and the
' response carries a JournalSession. Both forward their argument unchanged to GenericMessage.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Session

Namespace Messages.Session

    Public Class StartNewJournalMessageResponseMessage
        Inherits GenericMessage(Of JournalSession)

        Public Sub New(content As JournalSession)
            MyBase.New(content)
        End Sub
    End Class

    Public Class StartNewJournalSessionRequestMessage
        Inherits GenericMessage(Of Action(Of JournalSession))

        Public Sub New(content As Action(Of JournalSession))
            MyBase.New(content)
        End Sub

    End Class
End Namespace
