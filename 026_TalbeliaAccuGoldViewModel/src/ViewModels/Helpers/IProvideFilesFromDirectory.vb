' Lists the standard preset files, read through the passed file system abstraction.
Imports System.IO.Abstractions

Namespace ViewModels.Helpers
  Public Interface IProvideFilesFromDirectory

    Function GetStandardPresetFilesList(fileSystem As IFileSystem) As IEnumerable(Of FileItem)

  End Interface
End Namespace
