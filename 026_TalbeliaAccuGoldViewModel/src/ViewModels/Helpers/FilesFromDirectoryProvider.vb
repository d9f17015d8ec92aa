' Lists the .agp measurement preset files in a fixed per-user folder as FileItem objects, working
' through an injected IFileSystem. Paths are enumerated, filtered to those that still exist, and
' then converted.
Imports System.IO.Abstractions

Namespace ViewModels.Helpers
Public Class FilesFromDirectoryProvider
    Implements IProvideFilesFromDirectory

    Public Function GetStandardPresetFilesList(fileSystem As IFileSystem) As IEnumerable(Of FileItem) Implements IProvideFilesFromDirectory.GetStandardPresetFilesList
        Dim dirPath As String = fileSystem.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Talbelia", "Accu-Gold 3", "Measurement Presets")

        Return New FilePathsList(GetFilesFromDirectory("*.agp", dirPath, fileSystem)).WhereFilesExists(fileSystem).ToFileItems(fileSystem)
    End Function

    Private Function GetFilesFromDirectory(searchPattern As String, folderPath As String, fileSystem As IFileSystem) As IEnumerable(Of String)
        ' A missing folder yields an empty sequence instead of an exception.
        Dim presetFilesFromDirectory As IEnumerable(Of String) = Enumerable.Empty(Of String)()

        If fileSystem.Directory.Exists(folderPath) Then
            presetFilesFromDirectory = fileSystem.Directory.EnumerateFiles(folderPath, searchPattern)
        End If

        Return presetFilesFromDirectory
    End Function
End Class

Public Class FilePathsList
    Inherits List(Of String)

    ''' <summary>
    ''' With the parameterless and capacity constructors private, each instance is built from a
    ''' source sequence.
    ''' </summary>
    Private Sub New()
    End Sub

    Private Sub New(capacity As Integer)
        MyBase.New(capacity)
    End Sub

    Public Sub New(source As IEnumerable(Of String))
        MyBase.New(source)
    End Sub

    Public Function WhereFilesExists(fileSystem As IFileSystem) As FilePathsList
        Return New FilePathsList(Me.Where(Function(x) fileSystem.File.Exists(x)))
    End Function

    Public Function ToFileItems(fileSystem As IFileSystem) As IEnumerable(Of FileItem)
        ' Select is deferred, so FileInfo objects and FileItems are created only when the result
        ' is enumerated, and again on each enumeration.
        Return Me.Select(Function(value) FileItem.FromFileInfo(fileSystem.FileInfo.FromFileName(value)))
    End Function
End Class
End Namespace
