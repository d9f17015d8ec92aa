Imports System.IO
Imports System.IO.Abstractions
Imports System.Collections.Concurrent
Imports System.Threading
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.AccuGold.Journal
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Session
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.ViewModels.Journal
Imports Xunit

''' <summary>
''' The journal list reaches the view models only through the JournalAdapter's messages.
''' </summary>
<Collection("Journal workspace")>
Public Class JournalTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets a fresh folder, so the index starts empty and Dispose can delete the
    ''' folder whole.
    ''' </summary>
    Private ReadOnly _directory As String = Path.Combine(Path.GetTempPath(), "AccuGoldJournal_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _messenger As New Messenger()
    ''' <summary>
    ''' Every journal update's list is queued here in the order it arrives, and NextList takes them
    ''' one at a time.
    ''' </summary>
    Private ReadOnly _updates As New BlockingCollection(Of List(Of SessionMetaInfoModel))
    Private _sessionFile As String

    Private Function NextList() As List(Of SessionMetaInfoModel)
        Dim list As List(Of SessionMetaInfoModel) = Nothing
        ' TryTake waits up to 5 s. On a timeout the assert fails with a message instead of the
        ' test going on with Nothing.
        Assert.True(_updates.TryTake(list, 5000), "no journal update arrived")
        Return list
    End Function

    <Fact>
    Public Async Function JournalListsRenamesAndDeletesASession() As Task
        Dim index As New JournalIndex(_directory, New FileSystem())
        Dim adapter As New JournalAdapter(_messenger, index, New SessionLoaderWrapper())
        ' ToList copies the content when the message arrives, so later changes to the index cannot
        ' alter a list that is already queued.
        _messenger.Register(Of UpdateJournalMessage)(Me, Sub(m) _updates.Add(m.Content.ToList()))
        Await index.Initialize()

        Dim started As JournalSession = Nothing
        ' The request carries a callback that hands back the new session; its file is kept so
        ' Dispose can delete it.
        _messenger.Send(New StartNewJournalSessionRequestMessage(Sub(s) started = s))
        _sessionFile = started.FileName
        Assert.Equal(started.Id, NextList().Single().SessionId)

        ' No current session answers the query, so the title goes to the index.
        _messenger.Send(New EditJournalSessionTitleMessage(started.Id, "Phantom"))
        Assert.Equal("Phantom", NextList().Single().DisplayTitle)

        _messenger.Send(New DeleteJournalSessionMessage(started.Id))
        ' The index is polled for up to 5 s because the delete need not have reached it yet.
        ' SpinUntil returns False on a timeout without failing, so the empty-list assert after the
        ' explicit update request is what actually checks the delete.
        SpinWait.SpinUntil(Function() Not index.GetAll().Result.Any(), 5000)
        _messenger.Send(New RequestJournalIndexUpdateMessage())
        Assert.Empty(NextList())
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The session file is removed on its own, since nothing shown places it under _directory.
        If _sessionFile IsNot Nothing AndAlso File.Exists(_sessionFile) Then File.Delete(_sessionFile)
        If Directory.Exists(_directory) Then Directory.Delete(_directory, True)
        ' The shared journal workspace is deleted only when it is empty, so entries put there by
        ' others stay. The "Journal workspace" collection keeps the tests that share it from
        ' running at the same time.
        If Directory.Exists(JournalDefinitions.JournalDefaultWorkspace) AndAlso Not Directory.EnumerateFileSystemEntries(JournalDefinitions.JournalDefaultWorkspace).Any() Then
            Directory.Delete(JournalDefinitions.JournalDefaultWorkspace)
        End If
    End Sub
End Class
