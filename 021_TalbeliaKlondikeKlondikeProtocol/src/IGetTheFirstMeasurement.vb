''' <summary>
''' Represents an interface to getting get the dates for the first measurement in the measurement cache command.
''' </summary>
Public Interface IGetTheFirstMeasurement

   ''' <summary>
   ''' Executes getting the first measurement date in the measurement cache command.
   ''' </summary>
   ''' <returns>The result of the command.</returns>
   Function Execute() As IdTupleDictionary
End Interface
