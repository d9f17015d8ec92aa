Imports System.IO
Imports System.IO.Abstractions
Imports Talbelia.AccuGold.MeasuringSettings
Imports Talbelia.AccuGold.MeasuringSettings.Exceptions
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Xunit

Public Class MeasuringSettingsStorageTests
    Implements IDisposable

    ''' <summary>
    ''' A new instance per test gives each test its own folder, which Dispose removes again.
    ''' </summary>
    Private ReadOnly _directory As String = Path.Combine(Path.GetTempPath(), "MeasuringSettingsTests_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Each call opens a new storage over the same folder and initializes it; a second call stands
    ''' for a restart that reads back from disk.
    ''' </summary>
    Private Async Function StartStorage() As Task(Of MeasuringSettingsJsonStorage)
        Dim storage As New MeasuringSettingsJsonStorage(New FileSystem(), _directory)
        Await storage.Initialize()
        Return storage
    End Function

    <Fact>
    Public Async Function SetIsAddedReadBackAfterRestartAndDeleted() As Task
        ' A dictionary nested inside the settings checks that nested values come back as
        ' YukonDataDictionary.
        Dim nested As New YukonDataDictionary From {{"Gain", 2L}}
        Dim settings As New YukonDataDictionary From {{"DgTriggerMode", "Auto"}, {"Sensor", nested}}
        ' CreatedAt and UpdatedAt differ, so the check below shows which one was read back.
        Dim added As New MeasuringSettingsSet With {.Id = Guid.NewGuid(), .Title = "Mammo preset", .CreatedAt = #2024-05-01 10:00:00#, .UpdatedAt = #2024-05-02 11:00:00#, .Settings = settings}
        Await (Await StartStorage()).AddOrUpdateItem(added)

        Dim restarted = Await StartStorage()
        Dim read = (Await restarted.GetAll()).Single()
        Assert.Equal(added.Id, read.Id)
        Assert.Equal("Mammo preset", read.Title)
        Assert.Equal(added.CreatedAt, read.CreatedAt)
        Assert.Equal("Auto", read.Settings("DgTriggerMode").ToString())
        Assert.IsType(Of YukonDataDictionary)(read.Settings("Sensor"))
        ' Comparing through Convert.ToInt64 keeps the check valid whatever integer type the
        ' storage returns for 2L.
        Assert.Equal(2L, Convert.ToInt64(DirectCast(read.Settings("Sensor"), YukonDataDictionary)("Gain")))

        Await restarted.Delete(read)
        ' A fresh storage sees no sets, so the delete was written to disk.
        Assert.Empty(Await (Await StartStorage()).GetAll())
    End Function

    <Fact>
    Public Async Function UpdateKeepsCreationTime() As Task
        Dim storage = Await StartStorage()
        Dim item As New MeasuringSettingsSet With {.Id = Guid.NewGuid(), .Title = "A", .CreatedAt = #2024-01-01#, .UpdatedAt = #2024-01-01#, .Settings = New YukonDataDictionary()}
        Await storage.AddOrUpdateItem(item)
        ' This save uses the same Id with a later CreatedAt: the title is replaced, but the first
        ' CreatedAt, 2024-01-01, is kept.
        Await storage.AddOrUpdateItem(New MeasuringSettingsSet With {.Id = item.Id, .Title = "B", .CreatedAt = #2025-01-01#, .UpdatedAt = #2025-01-01#, .Settings = New YukonDataDictionary()})

        Dim read = (Await storage.GetAll()).Single()
        Assert.Equal("B", read.Title)
        Assert.Equal(#2024-01-01#, read.CreatedAt)
    End Function

    <Fact>
    Public Async Function SaveWhileTheIndexCannotBeReadKeepsTheStoredSets() As Task
        Dim storage = Await StartStorage()
        Await storage.AddOrUpdateItem(New MeasuringSettingsSet With {.Id = Guid.NewGuid(), .Title = "A", .CreatedAt = #2024-01-01#, .UpdatedAt = #2024-01-01#, .Settings = New YukonDataDictionary()})
        ' The index ends halfway, as after a write that was cut short.
        Dim indexPath = Path.Combine(_directory, "MeasuringSettingsIndex.json")
        Dim stored = File.ReadAllText(indexPath)
        ' Integer division keeps the first half, for example 150 of 301 characters, which leaves
        ' the JSON unreadable.
        File.WriteAllText(indexPath, stored.Substring(0, stored.Length \ 2))
        Dim damaged = File.ReadAllText(indexPath)

        ' A save fails with MeasuringSettingsException when the stored index cannot be parsed.
        Await Assert.ThrowsAsync(Of MeasuringSettingsException)(Function() storage.AddOrUpdateItem(New MeasuringSettingsSet With {.Id = Guid.NewGuid(), .Title = "B", .CreatedAt = #2025-01-01#, .UpdatedAt = #2025-01-01#, .Settings = New YukonDataDictionary()}))

        ' The damaged file is left exactly as it was, not overwritten by an index holding only the
        ' new set "B".
        Assert.Equal(damaged, File.ReadAllText(indexPath))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_directory) Then Directory.Delete(_directory, True)
    End Sub

End Class
