' Forwards a small set of directory and file operations to an injected System.IO.Abstractions file
' system. Callers depend on IFileSystemWrapper instead of the real disk, so a test can pass in a
' fake file system and nothing else changes.
Imports System.IO.Abstractions

Namespace Persistence

Public Class FileSystemWrapper
  Implements IFileSystemWrapper

#Region "Fields"

  Private ReadOnly _fileSystem As IFileSystem

#End Region

#Region "Constructor"

  Public Sub New(fileSystem As IFileSystem)
    _fileSystem = fileSystem
  End Sub

#End Region

#Region "Public Methods"

  Public Sub CreateDirectory(path As String) Implements IFileSystemWrapper.CreateDirectory
    _fileSystem.Directory.CreateDirectory(path)
  End Sub

  Public Sub CreateAndCloseFile(path As String) Implements IFileSystemWrapper.CreateAndCloseFile
    ' File.Create returns an open stream, and closing it at once leaves an empty file with no
    ' handle still held, so a later WriteAllText to the same path is not blocked.
    _fileSystem.File.Create(path).Close()
  End Sub

  Public Sub WriteAllTextToFile(path As String, content As String) Implements IFileSystemWrapper.WriteAllTextToFile
    _fileSystem.File.WriteAllText(path, content)
  End Sub

  Public Function GetDirectoryInfoFromName(path As String) As DirectoryInfoBase Implements IFileSystemWrapper.GetDirectoryInfoFromName
    Return _fileSystem.DirectoryInfo.FromDirectoryName(path)
  End Function

  Public Function ReadAllTextFromFile(path As String) As String Implements IFileSystemWrapper.ReadAllTextFromFile
    Return _fileSystem.File.ReadAllText(path)
  End Function

  Public Function FileExists(path As String) As Boolean Implements IFileSystemWrapper.FileExists
    Return _fileSystem.File.Exists(path)
  End Function

#End Region

End Class

End Namespace
