' Defines a serializable connection error whose default short label is the no-memory resource
' text, converted with ToLabel. Each constructor forwards to ConnectionException. Missing labels
' are replaced by that resource label, and missing error ids by ErrorId.Empty. Despite its name,
' the type inherits ConnectionException, so catch blocks for OutOfMemoryException do not catch it.
Imports Obdedex.Base
Imports Talbelia.Devices.AccuGold.Definitions.Exceptions
Imports Talbelia.Devices.My.Resources

Namespace Digitizer.Exceptions
    <Serializable()>
    Public Class ConnectionOutOfMemoryException
        Inherits ConnectionException

        Public Sub New()
            MyBase.New(DeviceStrings.ErrorTextNoMemory.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message, DeviceStrings.ErrorTextNoMemory.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(errorId As ErrorId)
            MyBase.New(DeviceStrings.ErrorTextNoMemory.ToLabel, errorId)
        End Sub

        ''' <summary>
        ''' Carries only the supplied label and id; the no-memory resource text is not used.
        ''' </summary>
        Public Sub New(shortLabel As ShortLabel, errorId As ErrorId)
            MyBase.New(shortLabel, errorId)
        End Sub


        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, DeviceStrings.ErrorTextNoMemory.ToLabel, ErrorId.Empty, innerException)
        End Sub

        ''' <summary>
        ''' Chains to the three-argument overload below, so a change to that overload also changes
        ''' this one.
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
        ''' Deserialization entry point; it only passes the stored data to the base.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
End Namespace
