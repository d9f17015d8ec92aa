''' <summary>
''' Represents an interface to an object that can cancel a pending sleep.
''' </summary>
Public Interface ICancelPendingSleep
   Inherits IExecuteACommand

   ''' <summary>
   ''' Cancels any pending the sleep requests.
   ''' </summary>
   Shadows Sub Execute()
End Interface
