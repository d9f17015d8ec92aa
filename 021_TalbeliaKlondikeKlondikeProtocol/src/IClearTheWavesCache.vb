''' <summary>
''' Command contract exposing a parameterless Execute that shadows any inherited Execute.
''' </summary>
Public Interface IClearTheWavesCache
   Inherits IExecuteACommand

   Shadows Sub Execute()
End Interface
