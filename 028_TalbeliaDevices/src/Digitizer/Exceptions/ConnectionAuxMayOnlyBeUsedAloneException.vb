Imports System.Runtime.Serialization
Imports Obdedex.Base
Imports Talbelia.Devices.AccuGold.Definitions.Exceptions
Imports Talbelia.Devices.My.Resources

Namespace Digitizer.Exceptions

    ''' <summary> Thrown if Light Sensor is used together with other Pads. </summary>
    <Serializable()>
    Public Class ConnectionAuxMayOnlyBeUsedAloneException
        Inherits ConnectionException

        ''' <summary> Creates a new connection AUX may only be used alone exception exception. </summary>
        Public Sub New()
            ' Without arguments the short label comes from the light-sensor resource text and the
            ' empty error id is attached.
            MyBase.New(DeviceStrings.ErrorTextLightSensorMayOnlyBeUsedAlone.ToLabel(), ErrorId.Empty())
        End Sub

        ''' <summary> Creates a new connection AUX may only be used alone exception exception. </summary>
        Public Sub New(ByVal message As String)
            ' The message stays separate from the short label, which still comes from the resource
            ' text.
            MyBase.New(message, DeviceStrings.ErrorTextLightSensorMayOnlyBeUsedAlone.ToLabel(), ErrorId.Empty())
        End Sub

        ''' <summary> Creates a new connection AUX may only be used alone exception exception. </summary>
        ''' <param name="errorId"> Identifier for the error. </param>
        Public Sub New(errorId As ErrorId)
            MyBase.New(DeviceStrings.ErrorTextLightSensorMayOnlyBeUsedAlone.ToLabel(), errorId)
        End Sub

        ''' <summary>
        ''' Creates a new Connection Aux May Only Be Used Alone Exception exception.
        ''' </summary>
        ''' <param name="shortLabel"> A short, expressive message to describe the error. </param>
        ''' <param name="errorId">    Identifier for the error. </param>
        Public Sub New(shortLabel As ShortLabel, errorId As ErrorId)
            ' Label and id are used as given, so the resource text is not applied here.
            MyBase.New(shortLabel, errorId)
        End Sub

        ''' <summary>
        ''' Keeps the cause as inner exception; label and id default as in the parameterless form.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, DeviceStrings.ErrorTextLightSensorMayOnlyBeUsedAlone.ToLabel(), ErrorId.Empty(), innerException)
        End Sub

        ''' <summary>
        ''' Creates a new Connection Aux May Only Be Used Alone Exception exception.
        ''' </summary>
        ''' <param name="message">    A brief message to describe the error. </param>
        ''' <param name="shortLabel"> A short, expressive message to describe the error. </param>
        Public Sub New(message As String, shortLabel As ShortLabel)
            ' Chains to the three-argument form so the empty error id is supplied in one place.
            Me.New(message, shortLabel, ErrorId.Empty())
        End Sub

        ''' <summary>
        ''' Creates a new Connection Aux May Only Be Used Alone Exception exception.
        ''' </summary>
        ''' <param name="message">    A brief message to describe the error. </param>
        ''' <param name="shortLabel"> A short, expressive message to describe the error. </param>
        ''' <param name="errorId">    Identifier for the error. </param>
        Public Sub New(message As String, shortLabel As ShortLabel, errorId As ErrorId)
            MyBase.New(message, shortLabel, errorId)
        End Sub

        ''' <summary>
        ''' Creates a new Connection Aux May Only Be Used Alone Exception exception.
        ''' </summary>
        ''' <param name="message">    A brief message to describe the error. </param>
        ''' <param name="shortLabel"> A short, expressive message to describe the error. </param>
        ''' <param name="errorId">    Identifier for the error. </param>
        ''' <param name="innerException"> The inner exception. </param>
        Public Sub New(message As String, shortLabel As ShortLabel, errorId As ErrorId, innerException As Exception)
            MyBase.New(message, shortLabel, errorId, innerException)
        End Sub

        ''' <summary>
        ''' Same as the four-argument form, with the empty error id.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal shortLabel As ShortLabel, ByVal innerException As Exception)
            MyBase.New(message, shortLabel, ErrorId.Empty(), innerException)
        End Sub

        ''' <summary>
        ''' Creates a new Connection Aux May Only Be Used Alone Exception exception.
        ''' </summary>
        ''' <param name="info">    The info. </param>
        ''' <param name="context"> The context. </param>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Serializable exceptions need this constructor to be rebuilt on deserialization;
            ' stored state is handled by the base class.
            MyBase.New(info, context)
        End Sub
    End Class
End Namespace
