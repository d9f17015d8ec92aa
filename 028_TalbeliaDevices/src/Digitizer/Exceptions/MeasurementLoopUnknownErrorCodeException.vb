' Defines a serializable measurement-loop error that takes only plain messages, with no label or
' error id overloads. Its constructors forward to MeasurementLoopException, except the
' parameterless one, which relies on the implicit base call.
Namespace Digitizer.Exceptions


    <Serializable()>
    Public Class MeasurementLoopUnknownErrorCodeException
        Inherits AccuGold.Definitions.Exceptions.MeasurementLoopException


        ''' <summary>
        ''' With no explicit MyBase.New, the base class's parameterless constructor runs implicitly.
        ''' </summary>
        Sub New()
        End Sub

        Sub New(message As String)
            MyBase.New(message)
        End Sub

        Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        ''' <summary>
        ''' Public deserialization constructor that hands the stored data to
        ''' MeasurementLoopException.
        ''' </summary>
        Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
End Namespace
