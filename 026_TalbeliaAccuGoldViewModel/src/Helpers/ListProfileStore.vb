' Specialises the profile store for list profiles. It reads and writes its own file, passes loaded
' profiles through ProfilesResetter.ResetListProfiles, and creates new custom profiles with the
' list-specific generator.
Imports Talbelia.Devices.CommonTypes.Profiles
Imports Obdedex.MeasurementFramework.Profiles

Namespace Helpers
Public Class ListProfileStore
  Inherits ProfileStoreBase

  Public Const ListProfilesFileName As String = "ListProfiles.xml"

  Protected Overrides ReadOnly Property FileName As String
    Get
      Return ListProfilesFileName
    End Get
  End Property

  Public Overrides Function LoadAndMergeWithPredefined() As ViewingProfileCollection
    Return ProfilesResetter.ResetListProfiles(LoadProfiles())
  End Function

  Public Overrides Function CreateNewCustomProfile() As CustomProfile
    Return ProfileDefinitionGenerator.CreateListCustomProfile()
  End Function
End Class
End Namespace
