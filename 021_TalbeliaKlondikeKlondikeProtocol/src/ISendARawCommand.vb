''' <summary>
''' Represents an interface for executing a raw command command.
''' </summary>
Public Interface ISendARawCommand
   Inherits IExecuteACommand

   ''' <summary>
   ''' Sends a command and reply.
   ''' </summary>
   ''' <param name="command">The command to send.</param>
   ''' <returns>The reply string that is received.</returns>
   Shadows Function Execute(command As String) As String
End Interface
