' Returns recently used session file names, read through the given file system.
Imports System.IO.Abstractions

Namespace ViewModels.Helpers
  Public Interface IProvideRecentlyUsedFiles
    Function GetSessionFilenames(fileSystem As IFileSystem) As IEnumerable(Of FileItem)
  End Interface
End Namespace
