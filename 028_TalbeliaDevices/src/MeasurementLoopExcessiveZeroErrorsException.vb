' Exception for a measurement loop that hit too many zero errors, with the usual constructor set,
' including one for serialization.
Imports System.Runtime.Serialization
<Serializable()> _
Public Class MeasurementLoopExcessiveZeroErrorsException
    Inherits MeasurementLoopException

    ''' <summary>
    ''' Only this constructor sets ErrorDescription, from a localized resource text. The others
    ''' leave it to the base class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ErrorDescription = My.Resources.DeviceStrings.ErrorTextZeroOutOfRange
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    'Deserialisation ctor
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Required so the Serializable exception can be rebuilt from serialized data.
        MyBase.New(info, context)
    End Sub

End Class
