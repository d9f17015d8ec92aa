' Builds the full set of protocol commands for one connection, keyed by the contract interface
' each one implements. Callers fetch a command by interface type and cast it. Every command in a
' set shares the given transporter, and all except CloseConnection also share the given reply
' parser. Each call creates new instances, so sets from separate calls share only what was passed
' in.
Imports Talbelia.Klondike.KlondikeProtocol.Commands
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Json

Public NotInheritable Class CommandsFactory
    Implements ICommandsFactory

    Public Function GetCommands(commandTransporter As ITransportCommands) As Dictionary(Of System.Type, IExecuteACommand) Implements ICommandsFactory.GetCommands
        ' The one-argument overload uses a new JsonParser as the reply parser.
        Return GetCommands(commandTransporter, New JsonParser)
    End Function

    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling")> _
    Public Function GetCommands(commandTransporter As ITransportCommands, replyParser As IParseReply) As Dictionary(Of System.Type, IExecuteACommand) Implements ICommandsFactory.GetCommands

        ' Assigning through the indexer instead of calling Add means a repeated key would replace
        ' the earlier command rather than throw. The 23 keys below are all distinct.
        Dim commands As New Dictionary(Of Type, IExecuteACommand)

        commands(GetType(IStartMeasuring)) = New StartMeasurement(commandTransporter, replyParser)
        commands(GetType(IGetTheSystemState)) = New GetSystemState(commandTransporter, replyParser)
        commands(GetType(IGetTheFirstMeasurement)) = New GetFirstMeasurement(commandTransporter, replyParser)
        commands(GetType(IGetTheLastMeasurement)) = New GetLastMeasurement(commandTransporter, replyParser)
        commands(GetType(ISetTheSystemTime)) = New SetSystemTime(commandTransporter, replyParser)
        commands(GetType(IStopMeasuring)) = New StopMeasurement(commandTransporter, replyParser)
        commands(GetType(IGetAMeasurement)) = New GetMeasurement(commandTransporter, replyParser)
        commands(GetType(IDeleteAMeasurement)) = New DeleteMeasurement(commandTransporter, replyParser)
        commands(GetType(IGetSettings)) = New GetSettings(commandTransporter, replyParser)
        commands(GetType(IGetDescriptors)) = New GetDescriptors(commandTransporter, replyParser)
        commands(GetType(IGetTheFullWavesOfAMeasurement)) = New GetFullWaves(commandTransporter, replyParser)
        commands(GetType(IGetThePreviewWavesOfAMeasurement)) = New GetPreviewWaves(commandTransporter, replyParser)
        commands(GetType(IDeleteTheWavesOfAMeasurement)) = New DeleteWaves(commandTransporter, replyParser)
        commands(GetType(IClearTheWavesCache)) = New DeleteAllWaves(commandTransporter, replyParser)
        commands(GetType(IClearTheMeasurementCache)) = New DeleteCache(commandTransporter, replyParser)
        commands(GetType(ISetSettings)) = New SetSettings(commandTransporter, replyParser)
        commands(GetType(ISendARawCommand)) = New SendRawCommand(commandTransporter, replyParser)
        ' CloseConnection is the only command built without a parser, because its Execute reads no
        ' reply.
        commands(GetType(ICloseTheConnection)) = New CloseConnection(commandTransporter)
        commands(GetType(ICancelIonChamberStabilizing)) = New CancelIonChamberStabilizing(commandTransporter, replyParser)
        commands(GetType(ICancelPendingSleep)) = New CancelPendingSleep(commandTransporter, replyParser)
        commands(GetType(IStartTriggering)) = New StartTriggering(commandTransporter, replyParser)
        commands(GetType(IStopTriggering)) = New StopTriggering(commandTransporter, replyParser)
        commands(GetType(IUpdateSensors)) = New UpdateSensors(commandTransporter, replyParser)

        Return commands
    End Function
End Class
