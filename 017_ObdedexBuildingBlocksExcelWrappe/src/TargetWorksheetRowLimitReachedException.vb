''' <summary>
''' Thrown by WaveExporter once not every wave row fits below the start cell. It has the standard
''' constructor set, and its protected constructor supports deserialization to match the
''' Serializable attribute.
''' </summary>
<Serializable>
Public Class TargetWorksheetRowLimitReachedException
    Inherits ExcelWrapperException

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
