Namespace Exceptions

''' <summary>
''' Thrown when the journal cannot find, save or delete a session. The cause is kept as the inner
''' exception.
''' </summary>
Public Class JournalException : Inherits System.Exception
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

''' <summary>
''' Thrown when a session to import has the id of a session already in the journal.
''' </summary>
Public Class ImportExistingSessionException : Inherits JournalException
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class

End Namespace
