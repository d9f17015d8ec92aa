''' <summary>
''' Represents an interface to a get a measurement's waves preview command.
''' </summary>
Public Interface IGetThePreviewWavesOfAMeasurement
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes getting a measurement's preview waves command.
   ''' </summary>
   ''' <returns>The result of the command.</returns>
   Shadows Function Execute(measurementId As Long) As IdTupleDictionary
End Interface
