Namespace Measurement
    ''' <summary>
    ''' Raised when waves that are to be put side by side differ in start time or sample interval.
    ''' </summary>
    <Serializable>
    Public Class WavesAreNotCompatibleException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
