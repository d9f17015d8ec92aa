''' <summary>
''' Represents an interface to an object that can close the connection.
''' </summary>
Public Interface ICloseTheConnection
   Inherits IExecuteACommand

   ''' <summary>
   ''' Closes the connection.
   ''' </summary>
   Shadows Sub Execute()
End Interface
