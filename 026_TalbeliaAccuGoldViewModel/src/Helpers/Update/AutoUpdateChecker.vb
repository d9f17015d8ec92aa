' Checks for a newer release on a background task and asks the user through an MVVM Light message.
' A check goes online only when the last check was more than five days ago and the version service
' reports Online. A latest version the user dismissed earlier is never offered. The message
' callback opens the download page, records a dismissal, or does nothing. The last-check date is
' saved after each online comparison, and Dispose releases the VersionCheck.
Imports System.Reflection
Imports Obdedex.LogWrapper
Imports Obdedex.BuildingBlocks.DorbeLio
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

Namespace Helpers.Update
  Public Class AutoUpdateChecker
    Implements IDisposable
    Private Shared ReadOnly _log As New Logger("Talbelia.AccuGold.ViewModel.Helpers.AutoUpdateChecker")
    Private _versionChecker As VersionCheck
    Private _updaterCheckTimeAndDismiss As DateAndDismissChecker
    Private ReadOnly _websiteAccessor As New WebsiteAccessor()
    Private _isDisposed As Boolean

    Public Sub LookForNewVersionOnline()
      'What we WANT TO DO: Task.Run (Async will have no effect because nothing is awaited and for a single-line inline lambda method, FxCop Compliance is very low.
      Task.Factory.StartNew(AddressOf CheckForUpdatesAsync)
    End Sub

    Private Sub CheckForUpdatesAsync()
      Try
        ' New checker objects are created on every run, replacing those held from a previous run.
        InitUpdater()
        ' When the check is recent or offline nothing is saved, so the next call tries again.
        If _updaterCheckTimeAndDismiss.IsLastCheckMoreThanDaysAgo(5) Then
          If _versionChecker.IsOnline = OnlineStates.Online Then
            CheckForNewerVersion()
          End If
        End If
      Catch ex As Exception
        _log.Info("Update check failed", ex)
      End Try
    End Sub

    Private Sub InitUpdater()
      _updaterCheckTimeAndDismiss = New DateAndDismissChecker()
      _versionChecker = New VersionCheck(UpdateChecker.TalbeliaIdForAccuGold)
    End Sub

    Private Sub CheckForNewerVersion()
      Dim currentVersion As Version = Assembly.GetExecutingAssembly.GetName.Version
      ' Must run before LatestVersionInfo is read on the next line.
      _versionChecker.GetLatestVersion()
      If (Not _updaterCheckTimeAndDismiss.IsVersionDismissed(_versionChecker.LatestVersionInfo.Version) AndAlso _versionChecker.IsNewerVersionAvailable(currentVersion)) Then
        SendUpdateAvailableMessage()
      End If
      ' Runs whether or not the message was sent, so a newer version is offered again only after
      ' the next due check.
      _updaterCheckTimeAndDismiss.SetLastCheckDateToNow()
      _updaterCheckTimeAndDismiss.SaveSettings()
    End Sub

    Private Sub SendUpdateAvailableMessage()
      Dim message As ShowUpdateAvailableMessage = New ShowUpdateAvailableMessage("", AddressOf CheckForUpdatesAsyncResult)
      GalaSoft.MvvmLight.Messaging.Messenger.Default.Send(message)
    End Sub

    Private Sub CheckForUpdatesAsyncResult(result As MsgBoxResult)
      Select Case result
        Case MsgBoxResult.Yes
          _websiteAccessor.OpenSoftwareUpdateLink()
        Case MsgBoxResult.Cancel
          'Do not download the current version. Ask me again on startup.
        Case MsgBoxResult.No
          ' IsVersionDismissed will then skip this version on later checks.
          _updaterCheckTimeAndDismiss.AddToDismiss(_versionChecker.LatestVersionInfo.Version)
      End Select
    End Sub

    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
      If Not Me._isDisposed Then
        If disposing Then
          If _versionChecker IsNot Nothing Then
            _versionChecker.Dispose()
          End If
        End If
      End If
      ' Marked disposed even when disposing is False.
      Me._isDisposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
  End Class
End Namespace
