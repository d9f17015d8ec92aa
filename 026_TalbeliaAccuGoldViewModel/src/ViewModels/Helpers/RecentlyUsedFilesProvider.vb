' Keeps a most-recently-used list of session file paths in settings. The list is updated through
' the messenger whenever a session is opened or saved, with both message types handled by one
' method that reads the path from Content. Reading the list returns only files that still exist,
' ordered by last access date.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports System.IO.Abstractions

Namespace ViewModels.Helpers
    Public Class RecentlyUsedFilesProvider
        Implements IProvideRecentlyUsedFiles

        Private Const MaxRecentFiles = 10

        Private ReadOnly _messenger As IMessenger
        Private ReadOnly _settingsWrapper As SettingsWrapper

        Public Sub New(messenger As IMessenger, settingsWrapper As SettingsWrapper)
            _messenger = messenger
            _settingsWrapper = settingsWrapper

            _messenger.Register(Of SessionOpenedMessage)(Me, AddressOf AddToRecentFiles)
            _messenger.Register(Of SessionSavedMessage)(Me, AddressOf AddToRecentFiles)
        End Sub

        Public Function GetSessionFilenames(fileSystem As IFileSystem) As IEnumerable(Of FileItem) Implements IProvideRecentlyUsedFiles.GetSessionFilenames
            ' The order comes from each file's LastAccessedDate, not from the stored list order.
            ' Paths whose files no longer exist are skipped before the cap of ten is applied.
            Return New FilePathsList(GetMostRecentlyUsedFiles()) _
                .WhereFilesExists(fileSystem) _
                .ToFileItems(fileSystem) _
                .OrderByDescending(Function(x) x.LastAccessedDate) _
                .Take(MaxRecentFiles)
        End Function

        Private Sub AddToRecentFiles(msg As GenericMessage(Of String))
            UpdateRecentFiles(msg.Content)
        End Sub

        Private Function GetMostRecentlyUsedFiles() As List(Of String)
            Return _settingsWrapper.RecentlyUsedSessions
        End Function

        Private Sub UpdateRecentFiles(filePath As String)
            Dim recentlyUsed = _settingsWrapper.RecentlyUsedSessions

            ' A path that is already present is moved to the front rather than duplicated, so the
            ' count stays the same.
            If recentlyUsed.Contains(filePath) Then
                recentlyUsed.Remove(filePath)
            End If

            recentlyUsed.Insert(0, filePath)

            ' When a path is inserted into a full list of ten, the count becomes eleven, and
            ' RemoveAt(10) drops the oldest entry.
            While recentlyUsed.Count > MaxRecentFiles
                recentlyUsed.RemoveAt(MaxRecentFiles)
            End While

            _settingsWrapper.RecentlyUsedSessions = recentlyUsed
        End Sub

    End Class

End Namespace
