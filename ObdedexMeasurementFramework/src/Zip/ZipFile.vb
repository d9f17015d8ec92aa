Imports System.IO
Imports System.IO.Compression
Imports System.Text

Namespace Zip

    ''' <summary>
    ''' A zip archive held in memory. One made with New(stream) is written to that stream when it
    ''' is disposed; one read from a file is written back to the file on Dispose if an entry was
    ''' added or updated. Entry names use "/" between folders.
    ''' </summary>
    Public Class ZipFile
        Implements IDisposable

        Private ReadOnly _entries As New List(Of ZipFileEntry)
        Private _targetStream As Stream
        Private _targetPath As String
        Private _changed As Boolean
        Private _disposed As Boolean

        ''' <summary>
        ''' A new empty archive that is written to the stream on Dispose. The stream stays open.
        ''' </summary>
        Public Sub New(stream As Stream)
            _targetStream = stream
            _changed = True
        End Sub

        Private Sub New()
        End Sub

        Public Shared Function Read(fileName As String) As ZipFile
            Dim zip As ZipFile
            Using stream = File.OpenRead(fileName)
                zip = Load(stream)
            End Using
            zip._targetPath = fileName
            Return zip
        End Function

        ''' <summary>
        ''' Reads the archive and closes the stream.
        ''' </summary>
        Public Shared Function Read(stream As Stream) As ZipFile
            Try
                Return Load(stream)
            Finally
                stream.Dispose()
            End Try
        End Function

        Private Shared Function Load(stream As Stream) As ZipFile
            Dim zip As New ZipFile()
            Using archive As New ZipArchive(stream, ZipArchiveMode.Read, True)
                For Each entry In archive.Entries
                    If entry.FullName.EndsWith("/") Then
                        zip._entries.Add(New ZipFileEntry(entry.FullName, Nothing))
                    Else
                        Using entryStream = entry.Open(), buffer As New MemoryStream()
                            entryStream.CopyTo(buffer)
                            zip._entries.Add(New ZipFileEntry(entry.FullName, buffer.ToArray()))
                        End Using
                    End If
                Next
            End Using
            Return zip
        End Function

        ''' <summary>
        ''' The entry of this name, or Nothing.
        ''' </summary>
        Public Function Item(entryName As String) As IAmAZipFileEntry
            Return _entries.FirstOrDefault(Function(e) e.FileName = entryName)
        End Function

        Public ReadOnly Property Entries As ICollection(Of IAmAZipFileEntry)
            Get
                Return _entries.Cast(Of IAmAZipFileEntry)().ToList()
            End Get
        End Property

        ''' <summary>
        ''' Adds a text entry (UTF-8). A name that is already there throws ArgumentException.
        ''' </summary>
        Public Sub AddEntry(entryName As String, content As String)
            AddEntry(entryName, New UTF8Encoding(False).GetBytes(content))
        End Sub

        Public Sub AddEntry(entryName As String, content As Byte())
            If Item(entryName) IsNot Nothing Then
                Throw New ArgumentException($"The archive already holds an entry {entryName}", NameOf(entryName))
            End If
            _entries.Add(New ZipFileEntry(entryName, content))
            _changed = True
        End Sub

        ''' <summary>
        ''' Replaces the content of the entry, or adds it where there is none.
        ''' </summary>
        Public Sub UpdateEntry(entryName As String, content As String)
            _entries.RemoveAll(Function(e) e.FileName = entryName)
            AddEntry(entryName, content)
        End Sub

        ''' <summary>
        ''' Adds every file below the folder, named by its path relative to the folder.
        ''' </summary>
        Public Sub AddDirectory(directoryName As String)
            Dim root = Path.GetFullPath(directoryName).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            For Each filePath In Directory.GetFiles(root, "*", SearchOption.AllDirectories)
                Dim relative = filePath.Substring(root.Length + 1).Replace(Path.DirectorySeparatorChar, "/"c).Replace("\"c, "/"c)
                AddEntry(relative, File.ReadAllBytes(filePath))
            Next
        End Sub

        ''' <summary>
        ''' Writes every entry below the folder. An existing file is replaced when overwrite is set,
        ''' else it throws IOException.
        ''' </summary>
        Public Sub ExtractAll(path As String, overwrite As Boolean)
            For Each entry In _entries
                Dim target = IO.Path.Combine(path, entry.FileName.Replace("/"c, IO.Path.DirectorySeparatorChar))
                If entry.IsDirectory Then
                    Directory.CreateDirectory(target)
                    Continue For
                End If
                Dim folder = IO.Path.GetDirectoryName(target)
                If Not String.IsNullOrEmpty(folder) Then Directory.CreateDirectory(folder)
                If File.Exists(target) AndAlso Not overwrite Then
                    Throw New IOException($"The file {target} already exists")
                End If
                File.WriteAllBytes(target, entry.Content)
            Next
        End Sub

        Private Sub Save(stream As Stream)
            Using archive As New ZipArchive(stream, ZipArchiveMode.Create, True)
                For Each entry In _entries
                    If entry.IsDirectory Then
                        archive.CreateEntry(entry.FileName)
                    Else
                        Using entryStream = archive.CreateEntry(entry.FileName, CompressionLevel.Optimal).Open()
                            entryStream.Write(entry.Content, 0, entry.Content.Length)
                        End Using
                    End If
                Next
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _disposed Then Return
            _disposed = True
            If Not _changed Then Return
            If _targetStream IsNot Nothing Then
                Save(_targetStream)
            ElseIf _targetPath IsNot Nothing Then
                Using stream = File.Create(_targetPath)
                    Save(stream)
                End Using
            End If
        End Sub

    End Class

End Namespace
