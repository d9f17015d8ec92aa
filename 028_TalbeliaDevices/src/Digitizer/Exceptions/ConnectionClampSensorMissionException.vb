' Defines a serializable connection error whose default short label is the clamp-missing resource
' text, converted with ToLabel. Each constructor forwards to ConnectionException. Overloads
' without a label fill in that resource label. Overloads without an error id use ErrorId.Empty.
' The result is that a bare New() still carries a label and an id.
Imports System.Runtime.CompilerServices
Imports Obdedex.Base
Imports Talbelia.Devices.AccuGold.Definitions.Exceptions
Imports Talbelia.Devices.My.Resources

Namespace Digitizer.Exceptions


    <Serializable()>
    Public Class ConnectionClampSensorMissionException
        Inherits ConnectionException

        Public Sub New()
            MyBase.New(DeviceStrings.ErrorTextClampMissing.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message, DeviceStrings.ErrorTextClampMissing.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(errorId As ErrorId)
            MyBase.New(DeviceStrings.ErrorTextClampMissing.ToLabel, errorId)
        End Sub

        ''' <summary>
        ''' Replaces the default clamp-missing label with the caller's, keeping only the supplied
        ''' error id.
        ''' </summary>
        Public Sub New(shortLabel As ShortLabel, errorId As ErrorId)
            MyBase.New(shortLabel, errorId)
        End Sub

        ''' <summary>
        ''' The message and inner exception are kept, while the label falls back to the
        ''' clamp-missing text and the id to ErrorId.Empty.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, DeviceStrings.ErrorTextClampMissing.ToLabel, ErrorId.Empty, innerException)
        End Sub

        ''' <summary>
        ''' Goes through the three-argument overload below, so edits there affect this overload too.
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
        ''' Rebuilds the exception from serialized data by passing it straight to the base.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
End Namespace
