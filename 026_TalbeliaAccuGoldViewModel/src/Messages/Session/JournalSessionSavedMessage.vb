' GenericMessage carrying a JournalSession as Content; receivers get the same reference the sender
' passed.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Session

Namespace Messages.Session

    Public Class JournalSessionSavedMessage
        Inherits GenericMessage(Of JournalSession)

        Public Sub New(content As JournalSession)
            MyBase.New(content)
        End Sub

    End Class
End Namespace
