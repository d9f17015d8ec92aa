' Reads zip archives by file path, either loading one or several named entries into memory streams
' or extracting the archive to a target location.
Imports System.IO

Namespace Helpers.Zip
  Public Interface IReadZipFiles

    Function ReadArchiveEntryInMemory(filePath As String, entryName As String) As MemoryStream

    Function ReadArchiveEntriesInMemory(filePath As String, entryNames As List(Of String)) As Dictionary(Of String, MemoryStream)

    Sub ExtractArchiveToLocation(filePath As String, targetPath As String)


  End Interface
End Namespace
