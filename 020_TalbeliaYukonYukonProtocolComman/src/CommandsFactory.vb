Imports Talbelia.Yukon.YukonProtocol.Commands.Json
Imports Talbelia.Yukon.YukonProtocol.Contracts

''' <summary>
''' Singleton with no state of its own. Each GetCommands call builds a fresh set of command
''' objects.
''' </summary>
Public NotInheritable Class CommandsFactory
    Implements ICommandsFactory

    ''' <summary>
    ''' The single instance is created when the class's shared fields are initialized, before any
    ''' caller can reach Instance, so publishing it needs no locking.
    ''' </summary>
    Private Shared ReadOnly _instance As New CommandsFactory

    ''' <summary>
    ''' The private constructor keeps outside code from creating more instances. Because the class
    ''' is NotInheritable, no subclass can either, so _instance stays the only object of this type.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Callers reach the factory only through this property, usually as an ICommandsFactory. Every
    ''' read returns the same object, so keeping the reference and reading the property again give
    ''' the same result.
    ''' </summary>
    Public Shared ReadOnly Property Instance As CommandsFactory
        Get
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' The default overload uses JsonParser both to read replies and to build request bodies.
    ''' </summary>
    Public Function GetCommands(ByVal commandTransporter As ITransportCommands) As Dictionary(Of Type, IExecuteACommand) Implements ICommandsFactory.GetCommands
        ' A new JsonParser is created on each call, so dictionaries from separate calls never
        ' share a parser. They still share a transporter if the caller passes the same one to both
        ' calls, and then closing through either dictionary reaches the other.
        Return GetCommands(commandTransporter, New JsonParser)
    End Function

    ''' <summary>
    ''' This overload builds the dictionary; the default overload only supplies a JsonParser and
    ''' forwards here. A caller can pass a different IParseReply to change how replies are read
    ''' without touching the command classes. Neither argument is checked for Nothing here; each
    ''' command's constructor receives them exactly as given. Each call creates new command objects,
    ''' so state held inside a command lasts only as long as the dictionary that holds it. Lookups
    ''' by a contract type that is not listed below raise KeyNotFoundException in the caller.
    ''' </summary>
    Public Function GetCommands(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply) As Dictionary(Of Type, IExecuteACommand) Implements ICommandsFactory.GetCommands

        ' Every command gets the same transporter, and all but CloseConnection get the same
        ' parser. Closing through one entry therefore affects all the others. Keys are the
        ' contract interfaces callers look up; a key listed twice throws ArgumentException
        ' when the dictionary is built.
        Return New Dictionary(Of Type, IExecuteACommand) From {
            {GetType(IOpenTheConnection), New OpenConnection(commandTransporter, replyParser)},
            {GetType(ICloseTheConnection), New CloseConnection(commandTransporter)},
            {GetType(IGetTheSystemState), New GetSystemState(commandTransporter, replyParser)},
            {GetType(ISetTheSystemTime), New SetSystemTime(commandTransporter, replyParser)},
            {GetType(IGetAMeasurement), New GetMeasurement(commandTransporter, replyParser)},
            {GetType(IGetTheFirstMeasurement), New GetFirstMeasurement(commandTransporter, replyParser)},
            {GetType(IGetTheLastMeasurement), New GetLastMeasurement(commandTransporter, replyParser)},
            {GetType(IDeleteAMeasurement), New DeleteMeasurement(commandTransporter, replyParser)},
            {GetType(IStartMeasuring), New StartMeasurement(commandTransporter, replyParser)},
            {GetType(IStopMeasuring), New StopMeasurement(commandTransporter, replyParser)},
            {GetType(IGetDescriptors), New GetDescriptors(commandTransporter, replyParser)},
            {GetType(IGetSettings), New GetSettings(commandTransporter, replyParser)},
            {GetType(ISetSettings), New SetSettings(commandTransporter, replyParser)},
            {GetType(IGetTheFullWavesOfAMeasurement), New GetFullWaves(commandTransporter, replyParser)},
            {GetType(IGetThePreviewWavesOfAMeasurement), New GetPreviewWaves(commandTransporter, replyParser)},
            {GetType(IDeleteTheWavesOfAMeasurement), New DeleteWaves(commandTransporter, replyParser)},
            {GetType(IClearTheWavesCache), New DeleteAllWaves(commandTransporter, replyParser)},
            {GetType(IClearTheMeasurementCache), New DeleteCache(commandTransporter, replyParser)},
            {GetType(ISendARawCommand), New SendRawCommand(commandTransporter, replyParser)},
            {GetType(ICancelIonChamberStabilizing), New CancelIonChamberStabilizing(commandTransporter, replyParser)},
            {GetType(ICancelPendingSleep), New CancelPendingSleep(commandTransporter, replyParser)},
            {GetType(IStartTriggering), New StartTriggering(commandTransporter, replyParser)},
            {GetType(IStopTriggering), New StopTriggering(commandTransporter, replyParser)},
            {GetType(IUpdateSensors), New UpdateSensors(commandTransporter, replyParser)},
            {GetType(IReanalizeRawData), New ReanalizeRawData(commandTransporter, replyParser)},
            {GetType(IUpdateMeasurementProfileLibrary), New UpdateMeasurementProfileLibrary(commandTransporter, replyParser)},
            {GetType(IInitializeFileTransfer), New InitializeFileTransfer(commandTransporter, replyParser)},
            {GetType(ITransferAFile), New TransferFile(commandTransporter, replyParser)},
            {GetType(IFinalizeFileTransfer), New FinalizeFileTransfer(commandTransporter, replyParser)},
            {GetType(IAbortFileTransfer), New AbortFileTransfer(commandTransporter, replyParser)}
        }
    End Function
End Class
