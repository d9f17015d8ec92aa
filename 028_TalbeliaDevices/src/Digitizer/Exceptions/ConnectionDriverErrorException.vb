' Defines a serializable connection error whose default short label is the driver-error resource
' text, run through ToLabel. Each constructor forwards to ConnectionException. Where no label is
' given, that resource label is supplied. Where no error id is given, ErrorId.Empty is used, so
' the same error can be raised with as much or as little detail as the caller has.
Imports Obdedex.Base
Imports Talbelia.Devices.AccuGold.Definitions.Exceptions
Imports Talbelia.Devices.My.Resources

Namespace Digitizer.Exceptions

    <Serializable()>
    Public Class ConnectionDriverErrorException
        Inherits ConnectionException

        Public Sub New()
            MyBase.New(DeviceStrings.ErrorTextDriverError.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message, DeviceStrings.ErrorTextDriverError.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(errorId As ErrorId)
            MyBase.New(DeviceStrings.ErrorTextDriverError.ToLabel, errorId)
        End Sub

        ''' <summary>
        ''' Ignores the driver-error resource text and carries only the label and id passed in.
        ''' </summary>
        Public Sub New(shortLabel As ShortLabel, errorId As ErrorId)
            MyBase.New(shortLabel, errorId)
        End Sub


        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, DeviceStrings.ErrorTextDriverError.ToLabel, ErrorId.Empty, innerException)
        End Sub

        ''' <summary>
        ''' Routes through the three-argument overload below with ErrorId.Empty instead of calling
        ''' the base directly.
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
        ''' Called during deserialization; all stored state is restored by the base constructor.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
End Namespace
