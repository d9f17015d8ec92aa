' Names journal index files after the current UTC tick count and finds the newest file in a
' directory by reading that count back out of each file name. When the directory has no JSON
' files, an empty index file is created, so a path is still returned for an empty directory.
Imports System.IO.Abstractions
Imports Talbelia.AccuGold.Journal.Persistence

Namespace Persistence


Public Class IndexFileHelper

  Public Shared Function GetNewIndexFileName() As String
    ' Ticks grow over time, so a later name carries a larger number; for example, a tick count of
    ' 5 gives index_5.json.
    Dim id As String = Date.UtcNow.Ticks.ToString
    Return $"index_{id}.json"
  End Function

  Public Shared Function GetLastUpdatedIndexFilePath(fileSystem As IFileSystemWrapper, directory As String) As String
    Dim directoryInfo As DirectoryInfoBase = fileSystem.GetDirectoryInfoFromName(directory)
    Dim files As List(Of FileInfoBase) = directoryInfo.GetFiles("*.json", System.IO.SearchOption.TopDirectoryOnly).Cast(Of FileInfoBase).ToList

    If Not files.Any Then
      Dim newIndexFilePath = IO.Path.Combine(directory, GetNewIndexFileName)
      fileSystem.CreateAndCloseFile(newIndexFilePath)
      Return newIndexFilePath
    End If

    ' Because OrderBy is stable, the last file among equal keys wins, and a file with key 0 loses
    ' to any file that has a positive tick number.
    Return ExtractDateFromFileName(files).OrderBy(Function(x) x.Item1).LastOrDefault.Item2
  End Function

  Private Shared Function ExtractDateFromFileName(fileList As List(Of FileInfoBase)) As IEnumerable(Of Tuple(Of Long, String))
    Return fileList.Select(Function(f)
                             ' index_123.json splits on '_' and '.' into {index, 123, json} and
                             ' gets 123; notes.json has two parts and gets 0; a three-part name
                             ' with a non-numeric middle makes CType throw.
                             Dim parts = f.Name.Split("_"c, "."c)
                             Dim idx As Long = 0
                             If parts.Length = 3 Then
                               idx = CType(parts(1), Long)
                             End If
                             Return New Tuple(Of Long, String)(idx, f.FullName)
                           End Function)
  End Function

End Class

End Namespace
