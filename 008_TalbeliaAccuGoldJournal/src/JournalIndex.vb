' Keeps an index of journal sessions: stored metadata entries, plus at most one temporary session
' held only in memory. StartNewJournalSession creates that temporary session and its metadata.
' GetAll returns the stored entries with the temporary entry appended, and the id lookups in edit,
' delete, import and export go through GetAll, so they see it too. Editing the title of the
' temporary session or exporting it writes its file and stores its metadata. AddOrUpdate stores
' metadata only, and it and Delete drop the temporary session from memory. The two temp fields are
' set and cleared together, and IsTempSession checks only the metadata field.
Imports System.Collections.Generic
Imports System.IO.Abstractions
Imports System.Threading.Tasks
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.AccuGold.Journal.Exceptions

Public Class JournalIndex
    Implements IJournalIndex


    #Region "Properties"
    Private ReadOnly _fileSystem As IFileSystem
    Private ReadOnly _storage As IEntityRepository(Of SessionMetaInfo)
    ''' <summary>
    ''' Metadata of the in-memory temporary session, or Nothing when there is none.
    ''' </summary>
    Private _tempSessionInfo As SessionMetaInfo
    Private ReadOnly _sessionInfoFileHandler As ISessionInfoFileHandler

    Private _tempSession As JournalSession
    #End Region

    #Region "Constructors"
    Public Sub New(ByVal journalDirectoryPath As String)
        Me.New(journalDirectoryPath, new FileSystem())
    End Sub

    Public Sub New(ByVal journalDirectoryPath As String, ByVal fileSystem as IFileSystem)
        ' Session metadata goes through a SessionMetaInfoJsonStorage rooted at the journal
        ' directory.
        Me.New(new SessionMetaInfoJsonStorage(fileSystem, journalDirectoryPath), fileSystem, new SessionInfoFileHandler())
    End Sub

    Public Sub New(ByVal storage As IEntityRepository(Of SessionMetaInfo), ByVal fileSystem As IFileSystem, ByVal sessionInfoFileHandler As ISessionInfoFileHandler)
        _storage = storage
        _fileSystem = fileSystem
        _sessionInfoFileHandler = sessionInfoFileHandler
    End Sub
    #End Region


    #Region "Public Methods"
    ''' <summary>
    ''' Callers confirm a temporary session exists first, since _tempSession is used without a null
    ''' check. Clearing both fields afterwards makes the session count as a normal stored one.
    ''' </summary>
    Private Sub SaveTempSession(ByVal session As SessionMetaInfo)
        _tempSession.Save(_fileSystem)
        _tempSessionInfo = Nothing
        _tempSession = Nothing
    End Sub

    Private Function IsTempSession(ByVal sessionId As Guid) As Boolean
        Return _tempSessionInfo IsNot Nothing AndAlso _tempSessionInfo.Id = sessionId
    End Function

    Public Function StartNewJournalSession() As JournalSession Implements IJournalIndex.StartNewJournalSession
        ' Only one temporary session exists at a time, so starting another disposes and discards
        ' the previous unsaved one.
        If _tempSession IsNot Nothing Then
            _tempSession.Dispose()
            _tempSession = Nothing
        End If

        ' Each temporary session gets a fresh Guid, an empty title and the default workspace.
        _tempSession = new JournalSession(new MeasurementCollection(), JournalDefinitions.JournalDefaultWorkspace, String.Empty, Guid.NewGuid())
        _tempSessionInfo = _tempSession.ToSessionMetaInfo(_fileSystem)
        Return _tempSession
    End Function

    Private Sub DeleteSessionFile(ByVal filename As String)
        If _fileSystem.File.Exists(filename) Then
            _fileSystem.File.Delete(filename)
        End If

    End Sub

    Public Async Function EditSessionTitle(ByVal sessionId As Guid, ByVal title As String) As Task(Of Boolean) Implements IJournalIndex.EditSessionTitle
        ' An unknown id, temporary or stored, throws JournalException.
        Dim metaInfo As SessionMetaInfo = (await Me.GetAll()).FirstOrDefault(Function(x) x.Id = sessionId)
        If metaInfo Is Nothing Then
            Throw New JournalException("Session not found")
        End If

        ' Renaming the temporary session persists it. Stored sessions get the title in both the
        ' repository entry and their session file.
        if Me.IsTempSession(sessionId) Then
            await Me.SaveTempSessionWithTitle(title, metaInfo)
        Else
            await Me.UpdateSessionTitle(title, metaInfo)
        End If

        Return True
    End Function

    Private Async Function UpdateSessionTitle(ByVal title As String, ByVal session As SessionMetaInfo) As Task
        session.Title = title
        await _storage.AddOrUpdateItem(session)
        _sessionInfoFileHandler.UpdateSessionTitle(session.Filename, title)
    End Function

    Private Async Function SaveTempSessionWithTitle(ByVal title As String, ByVal session As SessionMetaInfo ) As Task

        ' The title goes on both the metadata and the session object, so the stored entry and the
        ' saved file agree.
        _tempSessionInfo.Title = title
        _tempSession.Title  = title
        Await _storage.AddOrUpdateItem(session)
        Me.SaveTempSession(session)
    End Function

    Public Async Function AddOrUpdate(ByVal session As JournalSession) As Task Implements IJournalIndex.AddOrUpdate
        Dim sessionMetaInfo As SessionMetaInfo = session.ToSessionMetaInfo(_fileSystem)
        Await _storage.AddOrUpdateItem(sessionMetaInfo)

        ' The metadata is stored but no session file is written here. A matching temporary session
        ' just stops being temporary.
        If Me.IsTempSession(session.Id) Then
            _tempSessionInfo = Nothing
            _tempSession = Nothing
        End If
    End Function

    Public Async Function GetAll() As Task(Of IEnumerable(Of SessionMetaInfo)) Implements IJournalIndex.GetAll
        Dim result As List(Of SessionMetaInfo) = (await _storage.GetAll()).ToList()
        'make sure that temp session is always top of the list when ordered by timestamp desc
        If (_tempSessionInfo IsNot Nothing) Then
            ' The temporary entry is appended after the stored ones and is not written to storage
            ' by this call.
            result.Add(_tempSessionInfo)
        End If

        Return result
    End Function

    Public Async Function Delete(ByVal sessionId As Guid) As Task Implements IJournalIndex.Delete
        ' A temporary session has nothing in the repository or on disk, so deleting it only drops
        ' the references.
        If Me.IsTempSession(sessionId) Then
            _tempSessionInfo = Nothing
            _tempSession = Nothing
        Else
            Dim sessionInfo As SessionMetaInfo = ( Await Me.GetAll()).FirstOrDefault(Function(x) x.Id = sessionId)
            If sessionInfo Is Nothing Then
               ' Unknown ids are ignored silently here, unlike in EditSessionTitle and
               ' ExportSessionToNewFile.
               Return
            End If

            Try
                Await _storage.Delete(sessionInfo)
            Catch ex As JournalException
                Throw
            End Try

            ' This runs only after the repository delete succeeds. DeleteSessionFile skips a file
            ' that is already gone.
            DeleteSessionFile(sessionInfo.Filename)
        End If
    End Function


    Public Async Function ImportSession(ByVal session As JournalSession) _
        As Task(Of SessionMetaInfo) Implements IJournalIndex.ImportSession
        Dim sessionMetaInfo As SessionMetaInfo = Nothing
        ' A Nothing session returns Nothing and writes nothing.
        If session IsNot Nothing Then
            ' A duplicate id, including the temporary session's id, throws
            ' ImportExistingSessionException before anything is written.
            Await CheckIsSessionAlreadyInJournal(session.Id)
            session.Save(_fileSystem)
            sessionMetaInfo = session.ToSessionMetaInfo(_fileSystem)
            Await _storage.AddOrUpdateItem(sessionMetaInfo)
        End If
        Return sessionMetaInfo

    End Function

    Private Async Function CheckIsSessionAlreadyInJournal(ByVal sessionId As Guid) As Task
        Dim allSessions As IEnumerable(Of SessionMetaInfo) = await Me.GetAll()
        If allSessions.Any(Function(x) x.Id = sessionId) Then
            Throw new ImportExistingSessionException($"A session with this id ({sessionId}) already exists")
        End If
    End Function


    Public Async Function Initialize() As Task Implements IJournalIndex.Initialize
        await _storage.Initialize()
    End Function

    public Async Function ExportSessionToNewFile(ByVal sessionId As Guid, ByVal fileName As String) As Task Implements IJournalIndex.ExportSessionToNewFile
        Dim sessionMetaInfo As SessionMetaInfo = (await GetAll()).FirstOrDefault(Function(x) x.Id = sessionId)

       If sessionMetaInfo Is Nothing Then
            Throw new JournalException("Session not found")
       End If

       ' A temporary session has no file yet, so it is stored and saved first, which also makes it
       ' permanent.
       If Me.IsTempSession(sessionId) Then
           Await _storage.AddOrUpdateItem(sessionMetaInfo)
           Me.SaveTempSession(sessionMetaInfo)
       End If

       ' Passing true overwrites an existing destination file.
       _fileSystem.File.Copy(sessionMetaInfo.Filename, fileName, true)
    End Function
    #End Region

End Class
