''' <summary>
''' Represents an interface to setting the system time.
''' </summary>
Public Interface ISetTheSystemTime
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes setting system time.
   ''' </summary>
   ''' <param name="dateTime">The date time.</param>
   Shadows Sub Execute(dateTime As Date)
End Interface
