''' <summary>
''' Represents an interface to serving the stop triggering command.
''' </summary>
Public Interface IStopTriggering
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes the stop triggering command.
   ''' </summary>
   Shadows Sub Execute()
End Interface
