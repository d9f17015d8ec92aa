''' <summary>
''' Represents an interface to serving the starting measuring command.
''' </summary>
Public Interface IStartMeasuring
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes the starting measuring command.
   ''' </summary>
   Shadows Sub Execute()
End Interface
