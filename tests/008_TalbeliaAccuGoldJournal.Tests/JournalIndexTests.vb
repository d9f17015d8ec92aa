Imports System.IO
Imports System.IO.Abstractions
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.AccuGold.Journal
Imports Talbelia.AccuGold.Journal.Exceptions
Imports Xunit

Public Class JournalIndexTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance of the test class for each test, so every test gets its own empty
    ''' temporary folder, which Dispose deletes with everything in it.
    ''' </summary>
    Private ReadOnly _directory As String = Path.Combine(Path.GetTempPath(), "JournalTests_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Dispose deletes these session files one by one, apart from the temporary folder, so files
    ''' written outside it are removed too.
    ''' </summary>
    Private ReadOnly _sessionFiles As New List(Of String)

    ''' <summary>
    ''' Each call builds a new index over the same folder and waits for Initialize before use. Tests
    ''' call it again to stand for a restart that reads only what earlier instances left on disk.
    ''' </summary>
    Private Async Function StartIndex() As Task(Of JournalIndex)
        Dim index As New JournalIndex(_directory, New FileSystem())
        Await index.Initialize()
        Return index
    End Function

    <Fact>
    Public Async Function SessionIsSavedRenamedExportedAndImportedOnce() As Task
        Dim index = Await StartIndex()
        Dim session = index.StartNewJournalSession()
        _sessionFiles.Add(session.FileName)
        Assert.Equal(session.Id, (Await index.GetAll()).Single().Id)
        ' A new session is listed by the index at once, but it has no file until it is saved.
        Assert.False(File.Exists(session.FileName))

        ' Titling the temporary session saves it; a second title rewrites the file's Info entry.
        Await index.EditSessionTitle(session.Id, "Phantom A")
        Assert.True(File.Exists(session.FileName))
        Await index.EditSessionTitle(session.Id, "Phantom B")
        ' Reading the file itself shows that the second title reached the saved session, not only
        ' the index entry.
        Dim reopened = MeasurementSession.Open(session.FileName)
        Assert.IsType(Of JournalSession)(reopened)
        Assert.Equal("Phantom B", reopened.Title)
        Assert.Equal("Phantom B", (Await index.GetAll()).Single().Title)

        Dim exported = Path.Combine(_directory, "exported.agold3")
        Await index.ExportSessionToNewFile(session.Id, exported)
        Await index.Delete(session.Id)
        Assert.False(File.Exists(session.FileName))
        Assert.Empty(Await index.GetAll())

        ' Written as a lambda so each call reopens the exported file and yields a new session
        ' object; the second import below needs one of its own.
        Dim import = Function() MeasurementSession.Open(exported).ToJournalSession(JournalDefinitions.JournalDefaultWorkspace)
        Dim imported = Await index.ImportSession(import())
        ' The import keeps the exported Id and title and writes the session file back at its
        ' former path.
        Assert.Equal(session.Id, imported.Id)
        Assert.Equal("Phantom B", imported.Title)
        Assert.True(File.Exists(session.FileName))
        ' Importing an Id the index already holds throws and adds no second entry.
        Await Assert.ThrowsAsync(Of ImportExistingSessionException)(Function() index.ImportSession(import()))
        Assert.Single(Await index.GetAll())
    End Function

    <Fact>
    Public Async Function ExportedTemporarySessionStaysInTheJournal() As Task
        Dim index = Await StartIndex()
        Dim session = index.StartNewJournalSession()
        _sessionFiles.Add(session.FileName)
        Dim exported = Path.Combine(_directory, "exported.agold3")

        Await index.ExportSessionToNewFile(session.Id, exported)

        Assert.True(File.Exists(exported))
        ' A fresh index still lists the session, so exporting did not take it out of the journal.
        Assert.Equal(session.Id, (Await (Await StartIndex()).GetAll()).Single().Id)
    End Function

    <Fact>
    Public Async Function IndexSurvivesRestartAndNewestIndexFileWins() As Task
        Dim session As New JournalSession(New MeasurementCollection(), _directory, "Kept", Guid.NewGuid())
        Await (Await StartIndex()).AddOrUpdate(session)
        ' This index file is numbered 1 and names another session. The restart below still reports
        ' only "Kept", so this file is not the one read.
        File.WriteAllText(Path.Combine(_directory, "index_1.json"), "{""Sessions"":[{""SessionId"":""" & Guid.NewGuid().ToString() & """,""Title"":""Old"",""Sensors"":[]}]}")

        Dim restarted = (Await (Await StartIndex()).GetAll()).Single()
        Assert.Equal(session.Id, restarted.Id)
        Assert.Equal("Kept", restarted.Title)
        Assert.Equal(session.FileName, restarted.Filename)

        ' Numbered with the current UTC ticks plus 1000, this file counts as newer than the one
        ' written above. After a restart, its title for the same Id is what GetAll returns.
        File.WriteAllText(Path.Combine(_directory, $"index_{Date.UtcNow.Ticks + 1000}.json"), "{""Sessions"":[{""SessionId"":""" & session.Id.ToString() & """,""Title"":""Newer"",""Sensors"":[]}]}")
        Assert.Equal("Newer", (Await (Await StartIndex()).GetAll()).Single().Title)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In _sessionFiles
            If File.Exists(f) Then File.Delete(f)
        Next
        If Directory.Exists(_directory) Then Directory.Delete(_directory, True)
        ' The shared default workspace is removed only when it is empty, so anything else kept
        ' there survives.
        If Directory.Exists(JournalDefinitions.JournalDefaultWorkspace) AndAlso Not Directory.EnumerateFileSystemEntries(JournalDefinitions.JournalDefaultWorkspace).Any() Then
            Directory.Delete(JournalDefinitions.JournalDefaultWorkspace)
        End If
    End Sub

End Class
