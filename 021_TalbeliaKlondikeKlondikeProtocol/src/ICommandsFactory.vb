''' <summary>
''' Represents an interface to an objects that creates the command objects.
''' </summary>
Public Interface ICommandsFactory

   ''' <summary>
   ''' Gets all commands.
   ''' </summary>
   ''' <returns>Commands dictionary.</returns>
   Function GetCommands(commandTransporter As ITransportCommands) As Dictionary(Of Type, IExecuteACommand)

   ''' <summary>
   ''' Same as the other overload, but the created commands are given the supplied reply parser.
   ''' </summary>
   Function GetCommands(commandTransporter As ITransportCommands, replyParser As IParseReply) As Dictionary(Of Type, IExecuteACommand)

End Interface
