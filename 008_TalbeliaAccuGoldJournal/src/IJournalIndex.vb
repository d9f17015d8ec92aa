' Declares the journal session index, which takes full JournalSession objects but returns only
' SessionMetaInfo summaries, and addresses sessions by Guid for deletion, retitling and export.
Imports Obdedex.MeasurementFramework.Session

Public Interface IJournalIndex
    Function Initialize() As Task
    Function AddOrUpdate(session As JournalSession) As Task
    Function GetAll() As Task(Of IEnumerable(Of SessionMetaInfo))
    Function Delete(sessionId as Guid) As Task
    ''' <summary>
    ''' Unlike the other members, this one is synchronous and returns the new session directly.
    ''' </summary>
    Function StartNewJournalSession() As JournalSession
    Function EditSessionTitle(sessionId As Guid, title As String) As Task(Of Boolean)
    Function ExportSessionToNewFile(sessionId As Guid, fileName As String) As Task
    Function ImportSession(session As JournalSession) As Task(Of SessionMetaInfo)
End Interface
