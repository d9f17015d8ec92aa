' GenericMessage whose Content is a MeasurementSession, forwarded unchanged to the base
' constructor.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Session

Namespace Messages.Session

    Public Class SessionChangedMessage
        Inherits GenericMessage(Of MeasurementSession)
        Public Sub New(session As MeasurementSession)
            MyBase.New(session)
        End Sub

    End Class
End Namespace
