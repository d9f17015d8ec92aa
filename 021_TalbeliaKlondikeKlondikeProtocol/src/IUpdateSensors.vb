''' <summary>
''' Represents an interface to updating all sensors command.
''' </summary>
Public Interface IUpdateSensors
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes updating all sensors command.
   ''' </summary>
   Shadows Sub Execute()
End Interface
