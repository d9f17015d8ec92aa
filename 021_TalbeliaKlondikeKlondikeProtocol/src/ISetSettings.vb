''' <summary>
''' Represents an interface to setting measurement view settings command.
''' </summary>
Public Interface ISetSettings
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes setting views command.
   ''' </summary>
   ''' <param name="settings">The settings.</param>
   Shadows Sub Execute(settings As IdTupleDictionary)
End Interface
