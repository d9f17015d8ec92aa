' Specializes DigitizerException without extra state. Each constructor forwards its arguments (the
' parameterless one implicitly), and GetObjectData only delegates, so serialization stores exactly
' what the base stores.
Imports Talbelia.Devices.Digitizer.Exceptions

<Serializable>
Public Class ReadAgdmException : Inherits DigitizerException

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Public Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
End Class
