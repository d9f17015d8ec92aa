''' <summary>
''' Starts an external process from a file name, optionally with an argument string, and discards
''' the returned Process object.
''' </summary>
Public Class ProcessStarter
    Implements Helpers.IStartAProcess

    Public Sub Start(fileName As String) Implements Helpers.IStartAProcess.Start
        Dim unused = Process.Start(fileName)
    End Sub

    Public Sub Start(fileName As String, arguments As String) Implements Helpers.IStartAProcess.Start
        Dim unused = Process.Start(fileName, arguments)
    End Sub
End Class
