' Wraps a zip library behind two interfaces: ZipFileReaderWrapper opens archives from disk, and
' ZipFileWrapper forwards additions to a ZipFile it is given and disposes it. Reads scan every
' entry and copy each name match into a new MemoryStream that the caller then owns. Extraction
' first checks that every entry resolves inside the target folder, so a single bad entry stops it
' before anything is extracted.
Imports System.IO
Imports Obdedex.MeasurementFramework.Zip

Namespace Helpers.Zip
Public Class ZipFileReaderWrapper
    Implements IReadZipFiles

    Public Function ReadArchiveEntryInMemory(filePath As String, entryName As String) As MemoryStream Implements IReadZipFiles.ReadArchiveEntryInMemory
        Using archive = ZipFile.Read(New FileStream(filePath, FileMode.Open))
            For Each fileEntry As IAmAZipFileEntry In archive.Entries
                ' The match is exact and case-sensitive, the first matching entry wins, and
                ' Nothing is returned below when no entry matches.
                If fileEntry.FileName = entryName Then
                    Dim entryStream = New MemoryStream()
                    fileEntry.Extract(entryStream)
                    Return entryStream
                End If
            Next
        End Using
        Return Nothing
    End Function

    Public Function ReadArchiveEntriesInMemory(filePath As String, entryNames As List(Of String)) As Dictionary(Of String, MemoryStream) Implements IReadZipFiles.ReadArchiveEntriesInMemory
        Dim result As Dictionary(Of String, MemoryStream) = New Dictionary(Of String, MemoryStream)()
        Using archive = ZipFile.Read(New FileStream(filePath, FileMode.Open))
        For Each fileEntry As IAmAZipFileEntry In archive.Entries
            ' Requested names with no matching entry are simply absent from the result, and a
            ' duplicate entry name makes the dictionary Add throw.
            If entryNames.Contains(fileEntry.FileName) Then
                Dim entryStream = New MemoryStream()
                fileEntry.Extract(entryStream)
                result.Add(fileEntry.FileName, entryStream)
            End If
        Next
        End Using
        Return result
    End Function

    Public Sub ExtractArchiveToLocation(filePath As String, targetPath As String) Implements IReadZipFiles.ExtractArchiveToLocation
        Dim zip As ZipFile = Nothing
        ' Any exception, including a rejected entry, is passed on to the caller once the archive
        ' has been disposed.
        Try
            zip = ZipFile.Read(New FileStream(filePath, FileMode.Open))
            ' A null or empty target falls back to the current directory, made absolute so the
            ' prefix check compares full paths.
            Dim basePath = Path.GetFullPath(If(String.IsNullOrEmpty(targetPath), ".", targetPath))
            For Each fileEntry As IAmAZipFileEntry In zip.Entries
                If Not IsInsideFolder(basePath, fileEntry.FileName) Then
                    Throw New InvalidDataException("Archive entry resolves outside the target folder: " & fileEntry.FileName)
                End If
            Next
            zip.ExtractAll(targetPath, True)
        Catch ex As Exception
            Throw
        Finally
            ' zip is still Nothing if ZipFile.Read failed, and the null-conditional call then
            ' skips disposal.
            zip?.Dispose()
        End Try
    End Sub

    Private Shared Function IsInsideFolder(basePath As String, entryName As String) As Boolean
        Dim root = basePath
        ' The trailing separator stops a sibling such as C:\out2 from passing as inside C:\out.
        If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) AndAlso Not root.EndsWith(Path.AltDirectorySeparatorChar.ToString()) Then
            root &= Path.DirectorySeparatorChar
        End If
        ' Example: root C:\out\ with entry ..\x.txt resolves to C:\x.txt, which lacks the prefix,
        ' so the result is False; sub\a.txt gives C:\out\sub\a.txt and passes.
        Dim entryPath = Path.GetFullPath(Path.Combine(root, entryName))
        Return entryPath.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function
End Class

Public Class ZipFileWrapper
    Implements IAmAZipFile

    Private ReadOnly _zipFile As ZipFile

    Sub New(zipFile As ZipFile)
        Me._zipFile = zipFile
    End Sub

    Public Sub AddDirectory(directoryName As String) Implements IAmAZipFile.AddDirectory
        Me._zipFile.AddDirectory(directoryName)
    End Sub

    Public Sub AddEntry(entryName As String, content As String) Implements IAmAZipFile.AddEntry
        Me._zipFile.AddEntry(entryName, content)
    End Sub

    Private _disposedValue As Boolean ' Pour détecter les appels redondants

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag makes repeated Dispose calls harmless, and the wrapped ZipFile is disposed only
        ' on the explicit Dispose path.
        If Not Me._disposedValue Then
            If disposing Then
                Me._zipFile.Dispose()
            End If
            Me._disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IAmAZipFile.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
End Namespace
