' Loads and saves a profile collection in a file whose name each subclass supplies. LoadProfiles
' catches any exception from deserialization and then does four things. It logs a warning, copies
' the existing file under a new GUID name in the same folder, shows the user a toast and returns
' an empty collection. SaveProfiles serializes first and sends the saved message only after
' Serialize returns.
Imports Obdedex.LogWrapper
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Profiles
Imports System.IO

Namespace Helpers
Public MustInherit Class ProfileStoreBase
  Implements IStoreProfiles

  Private Shared ReadOnly Log As New Logger

  Protected MustOverride ReadOnly Property FileName As String

  Public MustOverride Function LoadAndMergeWithPredefined() As ViewingProfileCollection Implements IStoreProfiles.LoadAndMergeWithPredefined

  Public Function LoadProfiles() As ViewingProfileCollection Implements IStoreProfiles.LoadProfiles
    Dim profiles As ViewingProfileCollection
    Try
      profiles = ProfileSerializer.Deserialize(FileName)
    Catch ex As Exception
      HandleException(ex)
      profiles = New ViewingProfileCollection
    End Try
    Return profiles
  End Function

  Private Sub HandleException(ByVal ex As Exception)
    Log.Warn("Profiles could not be loaded.", ex)
    TryToBackupCorruptProfileFile()

    Dim failToast = New Toast.ToastFail(My.Resources.ViewModelResources.Toast_AddProfiles_LoadingError_Title, My.Resources.ViewModelResources.Toast_AddProfiles_LoadingError_Message, Toast.ToastClosingMode.WithUserConfirmation)
    Dim showToastMessage = New Messages.ShowToastMessage(failToast)
    Messenger.Default.Send(Of Messages.ShowToastMessage)(showToastMessage)
  End Sub

  Private Function TryToBackupCorruptProfileFile() As String
    Dim appDataProfilesPath = ProfileSerializer.GetAppDataPath(FileName)
    Dim result As String = String.Empty
    Try
      If File.Exists(appDataProfilesPath) Then
        ' The copy keeps the extension, so Profiles.xml becomes a GUID-named .xml file beside it,
        ' and repeated failures do not overwrite an earlier backup.
        Dim destination = Path.Combine(Path.GetDirectoryName(appDataProfilesPath), Guid.NewGuid().ToString() & Path.GetExtension(appDataProfilesPath))
        File.Copy(appDataProfilesPath, destination)
        result = destination
      End If
    Catch ex As Exception
      ' A failed backup is only logged, so the toast and the empty collection still follow.
      Log.Warn("Error while backing up profiles file.", ex)
    End Try
    Return result
  End Function

  Public Sub SaveProfiles(ByVal profiles As ViewingProfileCollection) Implements IStoreProfiles.SaveProfiles
    ProfileSerializer.Serialize(profiles, FileName)
    Messenger.Default.Send(Of Messages.ProfilesSavedToStoreMessage)(New Messages.ProfilesSavedToStoreMessage)
  End Sub

  Public MustOverride Function CreateNewCustomProfile() As CustomProfile Implements IStoreProfiles.CreateNewCustomProfile
End Class
End Namespace
