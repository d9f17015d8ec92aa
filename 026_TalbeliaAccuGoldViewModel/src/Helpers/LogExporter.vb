' Packs the log folder and a system-info text entry into a zip at a path the caller chooses. It
' then deletes the log files and opens the folder that holds the zip. ExportLogs does nothing when
' either the target's folder or the log folder is missing. The zip is fully written and closed
' before any log file is deleted.
Imports Talbelia.AccuGold.ViewModel.Helpers.Zip

Namespace Helpers
    Public Class LogExporter
        Private ReadOnly _zipFileFactory As IAmAZipFileFactory
        Private ReadOnly _logDirectory As IO.Abstractions.DirectoryInfoBase
        Private ReadOnly _processStarter As IStartAProcess
        Private ReadOnly _fileSystem As IO.Abstractions.IFileSystem
        Private ReadOnly _systemInfosHarvester As IHarvestSystemInfos

        Public Sub New()
            Me.New(New ProcessStarter, New IO.Abstractions.FileSystem, New SystemInfosHarvester, New ZipFileFactory())
        End Sub

        Public Sub New(processStarter As IStartAProcess, fileSystem As IO.Abstractions.IFileSystem, systemInfosHarvester As IHarvestSystemInfos, zipFileFactory As IAmAZipFileFactory)
            _zipFileFactory = zipFileFactory
            _processStarter = processStarter
            _fileSystem = fileSystem
            ' The folder the NLog writer writes the logs to. If it does not exist, ExportLogs does
            ' nothing.
            _logDirectory = _fileSystem.DirectoryInfo.FromDirectoryName(Obdedex.LogWrapper.LogWriterNLog.LogWriterFactory.DefaultLogDirectory)
            _systemInfosHarvester = systemInfosHarvester
        End Sub

        Public Sub ExportLogs(fileName As String)
            Dim targetPath As IO.Abstractions.FileInfoBase = _fileSystem.FileInfo.FromFileName(fileName)
            Dim directoryExists As Boolean

            ' Both folders must exist. A missing target folder or a missing log folder ends the
            ' call without an error or a message.
            directoryExists = targetPath.Directory.Exists AndAlso _logDirectory.Exists
            If Not directoryExists Then
                Exit Sub
            End If

            ExportTo(targetPath)
        End Sub

        Private Sub ExportTo(targetPath As System.IO.Abstractions.FileInfoBase)
            ' Log files are deleted only after CreateZipFile returns without an exception, so a
            ' failure while zipping keeps the logs.
            CreateZipFile(targetPath.FullName)
            ClearLogDirectory()
            OpenFolder(targetPath.DirectoryName)
        End Sub

        Private Sub CreateZipFile(fileName As String)
            ' FileMode.Create overwrites any existing file at the path. The inner Using disposes
            ' the zip before the stream closes, so the archive is finished inside the open stream.
            Using stream As IO.Stream = _fileSystem.File.Open(fileName, IO.FileMode.Create)
                Using zipFile As IAmAZipFile = _zipFileFactory.Create(stream)
                    zipFile.AddDirectory(_logDirectory.FullName)
                    ' The harvested system information is stored as its own entry next to the log
                    ' folder's contents.
                    zipFile.AddEntry("system_info.txt", _systemInfosHarvester.GetSystemInfos())
                End Using
            End Using
        End Sub

        Private Sub OpenFolder(path As String)
            _processStarter.Start(path)
        End Sub

        Private Sub ClearLogDirectory()
            ' GetFiles returns only files directly in the log folder; subfolders and their files
            ' are left in place.
            Dim logFiles As IO.Abstractions.FileInfoBase() = _logDirectory.GetFiles()

            For Each logFile In logFiles
                logFile.Delete()
            Next logFile
        End Sub
    End Class
End Namespace
