' Defines a serializable measurement-loop error whose default short label is the
' exceeding-refine-blocks resource text, converted with ToLabel. It follows the same pattern as
' the connection errors but derives from MeasurementLoopException. Overloads that omit the label
' use that resource label, and overloads that omit the error id use ErrorId.Empty.
Imports Obdedex.Base
Imports Talbelia.Devices.AccuGold.Definitions.Exceptions
Imports Talbelia.Devices.My.Resources

Namespace Digitizer.Exceptions
    <Serializable()>
    Public Class MeasurementLoopExceedingRefineBlocksException
        Inherits AccuGold.Definitions.Exceptions.MeasurementLoopException

        Public Sub New()
            MyBase.New(DeviceStrings.ErrorTextExceedingRefineBlocks.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message, DeviceStrings.ErrorTextExceedingRefineBlocks.ToLabel, ErrorId.Empty)
        End Sub

        Public Sub New(errorId As ErrorId)
            MyBase.New(DeviceStrings.ErrorTextExceedingRefineBlocks.ToLabel, errorId)
        End Sub

        ''' <summary>
        ''' Drops the resource label in favour of the caller's, keeping the supplied error id.
        ''' </summary>
        Public Sub New(label As ShortLabel, errorId As ErrorId)
            MyBase.New(label, errorId)
        End Sub

        ''' <summary>
        ''' Keeps the message and inner exception while supplying the default label and
        ''' ErrorId.Empty.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, DeviceStrings.ErrorTextExceedingRefineBlocks.ToLabel, ErrorId.Empty, innerException)
        End Sub

        ''' <summary>
        ''' Chains through the three-argument overload below with ErrorId.Empty, so both share one
        ''' base call.
        ''' </summary>
        Public Sub New(ByVal message As String, label As ShortLabel)
            Me.New(message, label, ErrorId.Empty)
        End Sub

        Public Sub New(ByVal message As String, label As ShortLabel, errorId As ErrorId)
            MyBase.New(message, label, errorId)
        End Sub

        Public Sub New(ByVal message As String, label As ShortLabel, errorId As ErrorId, ByVal innerException As Exception)
            MyBase.New(message, label, errorId, innerException)
        End Sub

        Public Sub New(ByVal message As String, label As ShortLabel, ByVal innerException As Exception)
            MyBase.New(message, label, ErrorId.Empty, innerException)
        End Sub


        ''' <summary>
        ''' Protected deserialization constructor; the base restores all stored state.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub


    End Class
End Namespace
