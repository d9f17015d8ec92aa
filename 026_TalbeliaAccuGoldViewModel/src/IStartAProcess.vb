''' <summary>
''' Wraps starting a process for a given file name behind an interface.
''' </summary>
Public Interface IStartAProcess
    Sub Start(fileName As String)
End Interface
