''' <summary>
''' Represents an interface to command transporter object.
''' </summary>
Public Interface ITransportCommands
   Inherits ICanBeCanceled, IReportProgress

   ''' <summary>
   ''' Sends and receives data text as string.
   ''' </summary>
   ''' <param name="command">The command.</param>
   ''' <returns>Reply string frame.</returns>
   Function SendAndReceive(command As String) As String

   ''' <summary>
   ''' Sends the specified command.
   ''' </summary>
   ''' <param name="command">The command.</param>
   Sub Send(command As String)

   ''' <summary>
   ''' Closes the transport connection.
   ''' </summary>
   Sub Close()
End Interface
