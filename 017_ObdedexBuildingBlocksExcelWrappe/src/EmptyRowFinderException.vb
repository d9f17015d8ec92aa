' Signals failures while searching a worksheet for an empty row, derived from
' ExcelWrapperException. It offers the standard message, inner-exception and serialization
' constructors.
Imports System.Runtime.Serialization

<Serializable>
Public Class EmptyRowFinderException
    Inherits ExcelWrapperException

    Public Sub New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    ''' <summary>
    ''' Lets the Serializable exception be rebuilt from serialized data.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
