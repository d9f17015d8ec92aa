''' <summary>
''' Represents an interface to serving the stop measuring command.
''' </summary>
Public Interface IStopMeasuring
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes the stop measuring command.
   ''' </summary>
   Shadows Sub Execute()
End Interface
