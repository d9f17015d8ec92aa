' Implements IAmAFileSystem over the real disk. The text writes catch every exception and log it
' as a warning instead of rethrowing. The directory calls go straight to System.IO.Directory, so
' their exceptions reach the caller.
Imports System.IO
Imports System.IO.Abstractions
Imports Obdedex.LogWrapper

Namespace Helpers.AutoExport

  Public Class FileSystemWrapper
    Implements IAmAFileSystem

    Private Shared ReadOnly Log As New Logger()

    Public Sub AppendText(path As String, text As String) Implements IAmAFileSystem.AppendText
      Try
        ' True appends, creating the file if it does not exist yet.
        My.Computer.FileSystem.WriteAllText(path, text, True)
      Catch ex As Exception
        Log.Log(LogLevel.Warning, ex, "Could not append to file! Path: {0}", path)
      End Try
    End Sub

    Public Sub WriteText(path As String, text As String) Implements IAmAFileSystem.WriteText
      Try
        ' False replaces any existing content.
        My.Computer.FileSystem.WriteAllText(path, text, False)
      Catch ex As Exception
        Log.Log(LogLevel.Warning, ex, "Could not write to file! Path: {0}", path)
      End Try
    End Sub

    Public Function CreateDirectory(path As String) As DirectoryInfo Implements IAmAFileSystem.CreateDirectory
      ' Also succeeds when the directory already exists.
      Return Directory.CreateDirectory(path)
    End Function

    Public Function DirectoryExists(path As String) As Boolean Implements IAmAFileSystem.DirectoryExists
      Return Directory.Exists(path)
    End Function
  End Class

End Namespace
