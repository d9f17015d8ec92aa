''' <summary>
''' Represents an interface to getting measurement info about last measurement in the measurement cache command.
''' </summary>
Public Interface IGetTheLastMeasurement
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes getting the info about last measurement in the measurement cache command.
   ''' </summary>
   ''' <returns>The result of the command.</returns>
   Shadows Function Execute() As IdTupleDictionary
End Interface
