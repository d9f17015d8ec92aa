' GenericMessage carrying one String as Content; the constructor passes it through unchanged,
' including Nothing.
Imports GalaSoft.MvvmLight.Messaging


Namespace Messages.Measurement

    Public Class AssignCommentToMeasurementMessage
        Inherits GenericMessage(Of String)

        Public Sub New(comment As String)
            MyBase.New(comment)
        End Sub

    End Class
End Namespace
