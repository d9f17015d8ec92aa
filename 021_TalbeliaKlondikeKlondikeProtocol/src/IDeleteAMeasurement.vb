''' <summary>
''' Represents an interface to deleting a measurement command.
''' </summary>
Public Interface IDeleteAMeasurement
   Inherits IExecuteACommand

   ''' <summary>
   ''' Takes a Long id, while IGetTheFullWavesOfAMeasurement takes an Integer.
   ''' </summary>
   Shadows Sub Execute(measurementId As Long)
End Interface
