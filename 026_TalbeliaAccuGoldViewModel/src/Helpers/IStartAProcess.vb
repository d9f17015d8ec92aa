Namespace Helpers
''' <summary>
''' Starts a Windows process.
''' </summary>
Public Interface IStartAProcess
    Sub Start(ByVal fileName As String)
    ''' <summary>
    ''' This overload also passes command-line arguments to the started file.
    ''' </summary>
    Sub Start(ByVal fileName As String, ByVal arguments As String)
End Interface
End Namespace
