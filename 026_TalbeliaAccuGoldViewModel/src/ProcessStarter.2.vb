''' <summary>
''' This one wraps the static method in "Process"
''' so you can easily replace it for test cases.
''' </summary>
''' <remarks>
''' I wish they would implement "IProcess" or "ISystem" with this interface abstracting them away from System.*
''' </remarks>
Public Class ProcessStarter
       Implements IStartAProcess

       '' <inheritdoc />
       Public Sub Start(ByVal fileName As String) Implements IStartAProcess.Start
           ' Process.Start opens documents and links with their associated program, as well as
           ' starting executables.
           Process.Start(fileName)
       End Sub
End Class
