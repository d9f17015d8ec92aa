''' <summary>
''' Represents an interface to a delete a measurement's waves command.
''' </summary>
Public Interface IDeleteTheWavesOfAMeasurement
   Inherits IExecuteACommand

   ''' <summary>
   ''' Shadows the base Execute; call through this interface to pass the id.
   ''' </summary>
   Shadows Sub Execute(measurementId As Long)
End Interface
