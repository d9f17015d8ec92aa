''' <summary>
''' Represents an interface to getting descriptors of different devices command.
''' </summary>
Public Interface IGetDescriptors
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes getting the descriptors command.
   ''' </summary>
   ''' <returns>The result of the command.</returns>
   Shadows Function Execute() As IdTupleDictionary
End Interface
