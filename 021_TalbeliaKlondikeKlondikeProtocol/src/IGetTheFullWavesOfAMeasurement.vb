''' <summary>
''' Represents an interface to a get a measurement's waves full command.
''' </summary>
Public Interface IGetTheFullWavesOfAMeasurement
   Inherits IExecuteACommand, ICanBeCanceled, IReportProgress

   ''' <summary>
   ''' Executes getting a measurement's full waves command.
   ''' </summary>
   ''' <returns>The result of the command.</returns>
   Shadows Function Execute(measurementId As Integer) As IdTupleDictionary
End Interface
