' Imports a profile library from a file path through the file system and zip reader passed in, and
' returns a Boolean result.
Imports System.IO.Abstractions
Imports Talbelia.AccuGold.ViewModel.Helpers.Zip

Namespace Helpers
Public Interface IProfileLibraryImporter
    Function ImportProfileLibrary(ByVal filePath As String, ByVal fileSystem As IFileSystem, ByVal zipFileReader As IReadZipFiles) As Boolean
End Interface
End Namespace
