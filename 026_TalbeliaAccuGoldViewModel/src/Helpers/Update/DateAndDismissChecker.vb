Namespace Helpers.Update
  ''' <summary>
  ''' Keeps the date of the last online update check and the versions the user declined, in the
  ''' user settings.
  ''' </summary>
  Public Class DateAndDismissChecker

    Public Function IsLastCheckMoreThanDaysAgo(days As Integer) As Boolean
      Return (DateTime.Now - My.Settings.LastUpdateCheckDate).TotalDays > days
    End Function

    Public Sub SetLastCheckDateToNow()
      My.Settings.LastUpdateCheckDate = DateTime.Now
    End Sub

    Public Function IsVersionDismissed(version As Version) As Boolean
      Return version IsNot Nothing AndAlso DismissedVersions().Contains(version.ToString())
    End Function

    ''' <summary>
    ''' The declined version is stored at once, so it stays declined after a restart.
    ''' </summary>
    Public Sub AddToDismiss(version As Version)
      My.Settings.DismissedUpdateVersions = String.Join(";", DismissedVersions().Concat({version.ToString()}))
      SaveSettings()
    End Sub

    Public Sub SaveSettings()
      My.Settings.Save()
    End Sub

    Private Shared Function DismissedVersions() As List(Of String)
      Return If(My.Settings.DismissedUpdateVersions, "").Split({";"c}, StringSplitOptions.RemoveEmptyEntries).ToList()
    End Function
  End Class
End Namespace
