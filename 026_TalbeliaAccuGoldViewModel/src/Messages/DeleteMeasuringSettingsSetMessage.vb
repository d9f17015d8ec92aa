' GenericMessage carrying a single Guid as its Content, with no other members.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

    Public Class DeleteMeasuringSettingsSetMessage
        Inherits GenericMessage(Of Guid)

        Public Sub New(content As Guid)
            MyBase.New(content)
        End Sub
    End Class

End Namespace
