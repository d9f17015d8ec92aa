' Defines a serializable connection error whose default short label is the chamber-adapter-vacant
' resource text, converted with ToLabel. Each constructor forwards to ConnectionException.
' Overloads that take no label insert that default label. Overloads that take no error id pass
' ErrorId.Empty, so callers supply only what differs from these defaults.
Imports Obdedex.Base
Imports Talbelia.Devices.AccuGold.Definitions.Exceptions
Imports Talbelia.Devices.My.Resources

Namespace Digitizer.Exceptions

    <Serializable()>
    Public Class ConnectionChamberAdapterVacantException
        Inherits ConnectionException

        Public Sub New()
            MyBase.New(DeviceStrings.ErrorTextChamberAdapterVacantException.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message, DeviceStrings.ErrorTextChamberAdapterVacantException.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(errorId As ErrorId)
            MyBase.New(DeviceStrings.ErrorTextChamberAdapterVacantException.ToLabel, errorId)
        End Sub

        ''' <summary>
        ''' Skips the default resource label entirely, so the label passed in is the only one the
        ''' exception carries.
        ''' </summary>
        Public Sub New(shortLabel As ShortLabel, errorId As ErrorId)
            MyBase.New(shortLabel, errorId)
        End Sub


        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, DeviceStrings.ErrorTextChamberAdapterVacantException.ToLabel, ErrorId.Empty, innerException)
        End Sub

        ''' <summary>
        ''' Chains through the three-argument overload below rather than the base, so a change there
        ''' also reaches this overload.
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
        ''' Lets the exception be rebuilt on deserialization; it only hands the stored data back to
        ''' the base.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
End Namespace
