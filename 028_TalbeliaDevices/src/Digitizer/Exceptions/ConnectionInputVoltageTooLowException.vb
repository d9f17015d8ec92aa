' Defines a serializable connection error whose default short label is the low-voltage resource
' text, converted with ToLabel. Each constructor forwards to ConnectionException. Overloads that
' omit the label substitute that resource label. Overloads that omit the error id substitute
' ErrorId.Empty, so every instance carries a label and an id even when built with no arguments.
Imports Obdedex.Base
Imports Talbelia.Devices.AccuGold.Definitions.Exceptions
Imports Talbelia.Devices.My.Resources

Namespace Digitizer.Exceptions

    <Serializable()>
    Public Class ConnectionInputVoltageTooLowException
        Inherits ConnectionException

        Public Sub New()
            MyBase.New(DeviceStrings.ErrorTextLowVoltage.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message, DeviceStrings.ErrorTextLowVoltage.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(errorId As ErrorId)
            MyBase.New(DeviceStrings.ErrorTextLowVoltage.ToLabel, errorId)
        End Sub

        ''' <summary>
        ''' The caller's label takes the place of the low-voltage text; nothing from the resource
        ''' file is used here.
        ''' </summary>
        Public Sub New(shortLabel As ShortLabel, errorId As ErrorId)
            MyBase.New(shortLabel, errorId)
        End Sub


        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, DeviceStrings.ErrorTextLowVoltage.ToLabel, ErrorId.Empty, innerException)
        End Sub

        ''' <summary>
        ''' Passes ErrorId.Empty to the three-argument overload below, so both end in the same base
        ''' call.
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
        ''' Lets a serialized instance be restored; the base reads all stored fields.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
End Namespace
