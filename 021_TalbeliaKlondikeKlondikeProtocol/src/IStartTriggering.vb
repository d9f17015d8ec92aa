''' <summary>
''' Represents an interface to serving the starting triggering command.
''' </summary>
Public Interface IStartTriggering
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes the starting the triggering command.
   ''' </summary>
   Shadows Sub Execute()
End Interface
