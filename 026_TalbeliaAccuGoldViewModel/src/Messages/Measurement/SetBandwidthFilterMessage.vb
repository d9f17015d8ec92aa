' GenericMessage carrying an Integer bandwidth as Content; the value is unchecked, so zero or
' negative values pass through.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Measurement

    Public Class SetBandwidthFilterMessage
        Inherits GenericMessage(Of Integer)

        Public Sub New(bandwidthHertz As Integer)
            MyBase.New(bandwidthHertz)
        End Sub
    End Class
End Namespace
