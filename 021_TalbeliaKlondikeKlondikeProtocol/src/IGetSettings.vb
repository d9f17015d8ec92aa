''' <summary>
''' Represents an interface to getting all settings command.
''' </summary>
Public Interface IGetSettings
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes getting all views command.
   ''' </summary>
   ''' <returns>The result of the command.</returns>
   Shadows Function Execute() As IdTupleDictionary
End Interface
