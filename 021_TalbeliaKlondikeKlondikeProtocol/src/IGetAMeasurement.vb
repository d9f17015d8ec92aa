''' <summary>
''' Represents an interface to get the notes and waves of one measurement command.
''' </summary>
Public Interface IGetAMeasurement
   Inherits IExecuteACommand

   ''' <summary>
   ''' Shadows the base Execute; call through this interface to get results.
   ''' </summary>
   Shadows Function Execute(measurementId As Long) As IdTupleDictionary
End Interface
