Imports System.IO
Imports System.IO.Abstractions
Imports Obdedex.MeasurementFramework.Zip
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Xunit

''' <summary>
''' The about view's log export: the log writer's folder and the system report go into the chosen
''' zip, the log folder is emptied and the target folder is shown.
''' </summary>
Public Class LogExportTests
    Implements IDisposable

    ' The folder the program's NLog writer writes its logs to.
    Private ReadOnly _logDirectory As String = Obdedex.LogWrapper.LogWriterNLog.LogWriterFactory.DefaultLogDirectory
    Private ReadOnly _target As String = Path.Combine(Path.GetTempPath(), "AccuGoldLogs_" & Guid.NewGuid().ToString("N") & ".zip")
    Private ReadOnly _created As New List(Of String)

    Private Class Starter
        Implements IStartAProcess
        Public Started As New List(Of String)
        Public Sub Start(fileName As String) Implements IStartAProcess.Start
            Started.Add(fileName)
        End Sub
        Public Sub Start(fileName As String, arguments As String) Implements IStartAProcess.Start
            Started.Add(fileName)
        End Sub
    End Class

    ''' <summary>
    ''' SystemInfosHarvester asks WMI through COM (GetObject("winmgmts:"), ManagementObjectSearcher),
    ''' which Mono does not have; the report's text is given here instead.
    ''' </summary>
    Private Class Harvester
        Implements IHarvestSystemInfos
        Public Function GetSystemInfos() As String Implements IHarvestSystemInfos.GetSystemInfos
            Return "System Infos:"
        End Function
    End Class

    Public Sub New()
        Dim folder = _logDirectory.TrimEnd(Path.DirectorySeparatorChar)
        While Not Directory.Exists(folder)
            _created.Insert(0, folder)
            folder = Path.GetDirectoryName(folder)
        End While
    End Sub

    <Fact>
    Public Sub LogExportZipsTheLogsAndTheSystemInfoAndEmptiesTheLogFolder()
        Directory.CreateDirectory(_logDirectory)
        File.WriteAllText(Path.Combine(_logDirectory, "AccuGold.log"), "started")
        File.WriteAllText(Path.Combine(_logDirectory, "AccuGold.1.log"), "older")
        Dim starter As New Starter()

        Call New LogExporter(starter, New FileSystem(), New Harvester(), New ZipFileFactory()).ExportLogs(_target)

        Dim zip = ZipFile.Read(_target)
        Assert.Equal({"AccuGold.1.log", "AccuGold.log", "system_info.txt"}, zip.Entries.Select(Function(e) e.FileName).OrderBy(Function(n) n, StringComparer.Ordinal))
        Dim report As New MemoryStream()
        zip.Item("system_info.txt").Extract(report)
        Assert.Contains("System Infos:", Text.Encoding.UTF8.GetString(report.ToArray()))
        Assert.Empty(Directory.GetFiles(_logDirectory))
        Assert.Equal({Path.GetDirectoryName(_target)}, starter.Started)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If File.Exists(_target) Then File.Delete(_target)
        If _created.Any() AndAlso Directory.Exists(_created.First()) Then Directory.Delete(_created.First(), True)
    End Sub
End Class
