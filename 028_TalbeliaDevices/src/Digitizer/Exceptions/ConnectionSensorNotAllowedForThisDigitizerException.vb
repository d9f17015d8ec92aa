' Defines a serializable connection error whose default short label is the sensor-not-allowed
' resource text, run through ToLabel. Each constructor forwards to ConnectionException. Omitted
' labels become that resource label, and omitted error ids become ErrorId.Empty. Unlike the other
' connection errors here, its resource key has no ErrorText prefix, so renaming resource keys by
' pattern would miss it.
Imports Obdedex.Base
Imports Talbelia.Devices.AccuGold.Definitions.Exceptions
Imports Talbelia.Devices.My.Resources

Namespace Digitizer.Exceptions

    <Serializable()>
    Public Class ConnectionSensorNotAllowedForThisDigitizerException
        Inherits ConnectionException

        Public Sub New()
            MyBase.New(DeviceStrings.ErrorSensorNotAllowedForThisDigitizer.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message, DeviceStrings.ErrorSensorNotAllowedForThisDigitizer.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(errorId As ErrorId)
            MyBase.New(DeviceStrings.ErrorSensorNotAllowedForThisDigitizer.ToLabel, errorId)
        End Sub

        ''' <summary>
        ''' Overrides the sensor-not-allowed label with the caller's, so the resource text is absent
        ''' from this exception.
        ''' </summary>
        Public Sub New(shortLabel As ShortLabel, errorId As ErrorId)
            MyBase.New(shortLabel, errorId)
        End Sub


        ''' <summary>
        ''' Keeps the message and cause, and fills the label and error id with their defaults.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, DeviceStrings.ErrorSensorNotAllowedForThisDigitizer.ToLabel, ErrorId.Empty, innerException)
        End Sub

        ''' <summary>
        ''' Reaches the base through the three-argument overload below rather than directly.
        ''' </summary>
        Public Sub New(ByVal message As String, shortLabel As ShortLabel)
            Me.New(message, shortLabel, ErrorId.Empty)
        End Sub

        Public Sub New(ByVal message As String, shortLabel As ShortLabel, errorId As ErrorId)
            MyBase.New(message, shortLabel, errorId)
        End Sub

        Public Sub New(ByVal message As String, shortLabel As ShortLabel, errorId As ErrorId, ByVal innerException As Exception)
            MyBase.New(message, shortLabel, errorId, innerException)
        End Sub

        Public Sub New(ByVal message As String, shortLabel As ShortLabel, ByVal innerException As Exception)
            MyBase.New(message, shortLabel, ErrorId.Empty, innerException)
        End Sub

        ''' <summary>
        ''' Restores a serialized instance by passing the data to the base.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
End Namespace
