' Defines two connection exceptions, one for a low clamp probe battery and one for a missing clamp
' sensor. Each constructor, including the deserialization constructor, sets ErrorDescription to
' its own class's text from the resource strings.
Imports System.Runtime.Serialization
''' <summary>
''' Sets the low-battery probe text on ErrorDescription.
''' </summary>
<Serializable()> Public Class ConnectionClampBatteryLowException

    Inherits ConnectionException

    ''' <summary>
    ''' Loaded when the type is first used and shared by every instance of this class.
    ''' </summary>
    Private Shared _errorText As String = My.Resources.DeviceStrings.ErrorTextProbeBattery

    Public Sub New()
        MyBase.New()
        ErrorDescription = _errorText
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
        ErrorDescription = _errorText
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
        ErrorDescription = _errorText
    End Sub
    ''' <summary>
    ''' Assigned after base deserialization, so the instance ends up with the resource text.
    ''' </summary>
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
        ErrorDescription = _errorText
    End Sub

End Class

''' <summary>
''' The missing-clamp counterpart. It has the same constructor pattern with a different resource
''' string.
''' </summary>
<Serializable()> Public Class ConnectionClampSensorMissionException

    Inherits ConnectionException

    ''' <summary>
    ''' Shared across instances and read once when the type is first used.
    ''' </summary>
    Private Shared _errorText As String = My.Resources.DeviceStrings.ErrorTextClampMissing

    Public Sub New()
        MyBase.New()
        ErrorDescription = _errorText
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
        ErrorDescription = _errorText
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
        ErrorDescription = _errorText
    End Sub

    ''' <summary>
    ''' Reassigns the description after the base restores the serialized state.
    ''' </summary>
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
        ErrorDescription = _errorText
    End Sub

End Class
