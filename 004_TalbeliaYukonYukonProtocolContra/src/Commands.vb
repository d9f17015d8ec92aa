' Declares the contracts of a measurement-device protocol layer: transports that send string
' commands or sized text packets, a chunk reader that pulls a message from a stream, a parser that
' converts between reply strings and KeyValueDictionary, a stream factory, and one interface per
' device command. ICommandsFactory ties these together by handing out command objects, keyed by
' their interface type, that share one ITransportCommands and optionally one IParseReply. The
' transports, the chunk reader and the full-waves command also inherit ICanBeCanceled and
' IReportProgress, so a long exchange can be stopped and can raise ProgressChanged.
Imports System.IO

#Region "Internal communication"

Public Interface ITransportCommands
    Inherits ICanBeCanceled, IReportProgress

    ''' <summary>
    ''' SendAndReceive returns the reply text for one command string, while Send returns nothing, so
    ''' only SendAndReceive hands the device's answer back to the caller.
    ''' </summary>
    Function SendAndReceive(command As String) As String

    Sub Send(command As String)

    Sub Close()

End Interface

Public Interface IReadChunks
    Inherits ICanBeCanceled, IReportProgress

    ''' <summary>
    ''' totalMessageSize is passed with the stream so the reader knows how many bytes make up the
    ''' whole message; the bytes come back as one array.
    ''' </summary>
    Function Read(input As System.IO.Stream, totalMessageSize As Integer) As Byte()

End Interface

''' <summary>
''' Adds Open, Close and IsSocketOpen around packet exchange and inherits IDisposable, so a holder
''' can wrap it in a Using block.
''' </summary>
Public Interface ITransportSizedPackets
    Inherits IDisposable, ICanBeCanceled, IReportProgress

    ReadOnly Property IsSocketOpen As Boolean

    Sub Open()

    Sub SendPacket(text As String)

    Function ReceivePacket() As String

    Sub Close()

End Interface

#End Region

#Region "Serialization/Deserialization"

Public Interface IParseReply

    ''' <summary>
    ''' GetResults turns a raw reply into a KeyValueDictionary, and BuildDocument goes the other
    ''' way, rendering elements back into a string.
    ''' </summary>
    Function GetResults(reply As String) As KeyValueDictionary

    Function BuildDocument(elements As KeyValueDictionary) As String

End Interface

#End Region

#Region "Commands Factory"

Public Interface ICommandsFactory
    ''' <summary>
    ''' Returns command objects keyed by interface Type, e.g. GetType(IStartMeasuring) mapped to the
    ''' object that runs that command; the second overload also supplies a reply parser.
    ''' </summary>
    Function GetCommands(commandTransporter As ITransportCommands) As Dictionary(Of Type, IExecuteACommand)

    Function GetCommands(commandTransporter As ITransportCommands, replyParser As IParseReply) As Dictionary(Of Type, IExecuteACommand)

End Interface

#End Region

#Region "Stream factory"

Public Interface ICreateStreams

    Function CreateStream() As System.IO.Stream

End Interface

#End Region

#Region "Commands"

Public Interface IAbortFileTransfer
    Inherits IExecuteACommand

    ''' <summary>
    ''' Like the initialize, transfer and finalize file-transfer commands, the result comes back as
    ''' an IdTupleDictionary.
    ''' </summary>
    Function Execute() As IdTupleDictionary

End Interface

Public Interface ICancelIonChamberStabilizing
    Inherits IExecuteACommand

    Sub Execute()

End Interface

Public Interface ICancelPendingSleep
    Inherits IExecuteACommand

    Sub Execute()

End Interface

Public Interface IClearTheMeasurementCache
    Inherits IExecuteACommand

    Sub Execute()

End Interface

Public Interface IClearTheWavesCache
    Inherits IExecuteACommand

    Sub Execute()

End Interface

Public Interface ICloseTheConnection
    Inherits IExecuteACommand

    Sub Execute()

End Interface

Public Interface IDeleteAMeasurement
    Inherits IExecuteACommand

    Sub Execute(measurementId As Long)

End Interface

Public Interface IDeleteTheWavesOfAMeasurement
    Inherits IExecuteACommand

    Sub Execute(measurementId As Long)

End Interface

Public Interface IFinalizeFileTransfer
    Inherits IExecuteACommand

    Function Execute(parameters As IdTupleDictionary) As IdTupleDictionary

End Interface

Public Interface IGetAMeasurement
    Inherits IExecuteACommand

    Function Execute(measurementId As Long) As IdTupleDictionary

End Interface

Public Interface IGetDescriptors
    Inherits IExecuteACommand

    Function Execute() As IdTupleDictionary

End Interface

Public Interface IGetSettings
    Inherits IExecuteACommand

    Function Execute() As IdTupleDictionary

End Interface

Public Interface IGetTheFirstMeasurement

    Function Execute() As IdTupleDictionary

End Interface

Public Interface IGetTheFullWavesOfAMeasurement
    Inherits IExecuteACommand, ICanBeCanceled, IReportProgress

    ''' <summary>
    ''' Unlike the other measurement commands, measurementId is Integer here, so a caller holding a
    ''' Long id must narrow it; the second overload adds a chunkIndex.
    ''' </summary>
    Function Execute(measurementId As Integer) As IdTupleDictionary

    Function Execute(measurementId As Integer, chunkIndex As Integer) As IdTupleDictionary

End Interface

Public Interface IGetTheLastMeasurement
    Inherits IExecuteACommand

    Function Execute() As IdTupleDictionary

End Interface

Public Interface IGetThePreviewWavesOfAMeasurement
    Inherits IExecuteACommand

    Function Execute(measurementId As Long) As IdTupleDictionary

End Interface

Public Interface IGetTheSystemState
    Inherits IExecuteACommand

    Function Execute() As IdTupleDictionary

End Interface

Public Interface IInitializeFileTransfer
    Inherits IExecuteACommand

    Function Execute(parameters As IdTupleDictionary) As IdTupleDictionary

End Interface

Public Interface IOpenTheConnection
    Inherits IExecuteACommand

    Sub Execute()

End Interface

Public Interface IReanalizeRawData
    Inherits IExecuteACommand

    Function Execute(settings As IdTupleDictionary) As IdTupleDictionary

End Interface

Public Interface ISendARawCommand
    Inherits IExecuteACommand

    ''' <summary>
    ''' The only command here whose result is a plain String rather than an IdTupleDictionary.
    ''' </summary>
    Function Execute(command As String) As String

End Interface

Public Interface ISetSettings
    Inherits IExecuteACommand

    Sub Execute(settings As IdTupleDictionary)

End Interface

Public Interface ISetTheSystemTime
    Inherits IExecuteACommand

    Sub Execute(dateTime As DateTime)

End Interface

Public Interface IStartMeasuring
    Inherits IExecuteACommand

    Sub Execute()

End Interface

Public Interface IStartTriggering
    Inherits IExecuteACommand

    Sub Execute()

End Interface

Public Interface IStopMeasuring
    Inherits IExecuteACommand

    Sub Execute()

End Interface

Public Interface IStopTriggering
    Inherits IExecuteACommand

    Sub Execute()

End Interface

Public Interface ITransferAFile
    Inherits IExecuteACommand

    Function Execute(parameters As IdTupleDictionary) As IdTupleDictionary

End Interface

Public Interface IUpdateMeasurementProfileLibrary
    Inherits IExecuteACommand

    Sub Execute()

End Interface

Public Interface IUpdateSensors
    Inherits IExecuteACommand

    Sub Execute()

End Interface

#End Region
