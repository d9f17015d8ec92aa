' Defines a serializable connection error whose default short label is the probe-battery resource
' text, run through ToLabel. Each constructor hands its arguments to ConnectionException. A
' missing label is replaced by that resource label. A missing error id becomes ErrorId.Empty. Only
' the overloads taking a ShortLabel let the caller replace the label.
Imports Obdedex.Base
Imports Talbelia.Devices.AccuGold.Definitions.Exceptions
Imports Talbelia.Devices.My.Resources

Namespace Digitizer.Exceptions

    <Serializable()>
    Public Class ConnectionClampBatteryLowException
        Inherits ConnectionException

        Public Sub New()
            MyBase.New(DeviceStrings.ErrorTextProbeBattery.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message, DeviceStrings.ErrorTextProbeBattery.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(errorId As ErrorId)
            MyBase.New(DeviceStrings.ErrorTextProbeBattery.ToLabel, errorId)
        End Sub

        ''' <summary>
        ''' Uses the caller's label instead of the battery text, so the resource label is absent
        ''' from this exception.
        ''' </summary>
        Public Sub New(shortLabel As ShortLabel, errorId As ErrorId)
            MyBase.New(shortLabel, errorId)
        End Sub


        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, DeviceStrings.ErrorTextProbeBattery.ToLabel, ErrorId.Empty, innerException)
        End Sub

        ''' <summary>
        ''' Delegates to the three-argument overload below with ErrorId.Empty, so the two share one
        ''' path to the base.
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
        ''' Required for deserialization of this serializable type; it adds no state of its own.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
End Namespace
