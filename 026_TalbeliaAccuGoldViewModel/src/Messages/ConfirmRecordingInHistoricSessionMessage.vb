' Wraps an Action(Of Boolean) as GenericMessage Content, so the sender hands receivers a callback
' that takes a Boolean.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

    Public Class ConfirmRecordingInHistoricSessionMessage
        Inherits GenericMessage(Of Action(Of Boolean))

        Public Sub New(content As Action(Of Boolean))
            MyBase.New(content)
        End Sub
    End Class

End Namespace
