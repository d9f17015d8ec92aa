' Specialises the profile store for measurement profiles. It uses its own file, passes loaded
' profiles through ProfilesResetter.Reset, and creates new custom profiles with the general
' generator.
Imports Talbelia.Devices.CommonTypes.Profiles
Imports Obdedex.MeasurementFramework.Profiles

Namespace Helpers
Public Class MeasureProfileStore
  Inherits ProfileStoreBase

  Public Const MeasureProfilesFileName As String = "Profiles.xml"

  Protected Overrides ReadOnly Property FileName As String
    Get
      Return MeasureProfilesFileName
    End Get
  End Property

  Public Overrides Function LoadAndMergeWithPredefined() As ViewingProfileCollection
    Return ProfilesResetter.Reset(LoadProfiles())
  End Function

  Public Overrides Function CreateNewCustomProfile() As CustomProfile
    Return ProfileDefinitionGenerator.CreateNewCustomProfile()
  End Function
End Class
End Namespace
