' Base for measurement-loop exceptions. Every constructor, including deserialization, sets
' ErrorDescription to the generic loop-error text, which subclasses may replace afterwards.
Imports System.Runtime.Serialization
<Serializable()> Public Class MeasurementLoopException
    Inherits DigitizerExceptionWithDescription

    Public Sub New()
        MyBase.New()
        ' The resource is read on each construction. Subclass constructors run this first and may
        ' then overwrite it.
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextLoopError
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextLoopError
    End Sub
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextLoopError
    End Sub
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextLoopError
    End Sub
End Class
