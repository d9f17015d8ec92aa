''' <summary>
''' Marker for a command object; the commands factory keys each command by the interface it
''' implements, which declares its Execute.
''' </summary>
Public Interface IExecuteACommand
End Interface
