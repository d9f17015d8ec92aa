''' <summary>
''' Builds a YukonClient from a sequence factory's open-connection, loop and close-connection
''' sequences, and rejects a Nothing factory with ArgumentNullException.
''' </summary>
Public NotInheritable Class YukonClientFactory

    Private Sub New()
    End Sub

    Public Shared Function Create(sequenceFactory As YukonSequenceFactory) As YukonClient

        If sequenceFactory Is Nothing Then Throw New ArgumentNullException(NameOf(sequenceFactory))

        Return New YukonClient(sequenceFactory.OpenConnectionSequence, sequenceFactory.CreateYukonLoopSequence(), sequenceFactory.CloseConnectionSequence)

    End Function
End Class
