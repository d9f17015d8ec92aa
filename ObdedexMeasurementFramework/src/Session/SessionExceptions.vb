Namespace Session

    ''' <summary>
    ''' A session could not be opened or saved; the cause is the inner exception.
    ''' </summary>
    <Serializable>
    Public Class MeasurementSessionException
        Inherits Exception

        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

    ''' <summary>
    ''' Loading the session file FileName failed.
    ''' </summary>
    <Serializable>
    Public Class SessionLoaderException
        Inherits Exception

        Public Sub New(message As String, fileName As String, innerException As Exception)
            MyBase.New(message, innerException)
            Me.FileName = fileName
        End Sub

        Public ReadOnly Property FileName As String
    End Class

    ''' <summary>
    ''' A raw data file to be saved with a session is missing.
    ''' </summary>
    <Serializable>
    Public Class RawDataNotFoundException
        Inherits Exception

        Public Sub New(fileName As String)
            MyBase.New($"Raw data file not found: {fileName}")
            Me.FileName = fileName
        End Sub

        Public ReadOnly Property FileName As String
    End Class

End Namespace
