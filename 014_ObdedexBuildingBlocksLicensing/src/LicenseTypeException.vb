Imports System.Runtime.Serialization

''' <summary>
''' Thrown by LicenseTypeChecker for an unknown root element name. The protected constructor is the
''' one binary serialization uses to rebuild the exception.
''' </summary>
<Serializable>
Public Class LicenseTypeException
    Inherits Exception

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
