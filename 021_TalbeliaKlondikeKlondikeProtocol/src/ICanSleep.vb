''' <summary>
''' Represents an interface to a delay mechanism.
''' </summary>
Public Interface ICanSleep

   ''' <summary>
   ''' Sleep for the specified milliseconds.
   ''' </summary>
   ''' <param name="milliseconds">The sleep time in milliseconds.</param>
   Sub Sleep(milliseconds As Integer)
End Interface
