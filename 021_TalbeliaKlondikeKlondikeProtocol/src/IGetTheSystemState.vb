''' <summary>
''' Represents an interface to a getting system state command.
''' </summary>
Public Interface IGetTheSystemState
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes getting the system state.
   ''' </summary>
   ''' <returns>The result of the command.</returns>
   Shadows Function Execute() As IdTupleDictionary
End Interface
