' Restores the built-in viewing profiles in a profile collection to their generated defaults while
' keeping any custom profile the user already has. Both public entry points change the collection
' passed in and return that same instance. One handles the standard profiles; the other handles
' the list profiles.
Imports Talbelia.Devices.AccuGold.Definitions.Profiles
Imports Obdedex.MeasurementFramework.Profiles

Namespace CommonTypes.Profiles
    Public NotInheritable Class ProfilesResetter
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Each default overwrites its existing match in place or is appended. A custom profile is
        ''' added only when none exists, so user customisation survives a reset.
        ''' </summary>
        Public Shared Function Reset(existingProfiles As ViewingProfileCollection) As ViewingProfileCollection
            ReplaceExistingWithDefault(existingProfiles, ProfileDefinitionGenerator.CreateAutoProfile)
            ReplaceExistingWithDefault(existingProfiles, ProfileDefinitionGenerator.CreateGeneralDoseProfile)
            ReplaceExistingWithDefault(existingProfiles, ProfileDefinitionGenerator.CreateGEAmxProfile)
            AddNewCustomProfileIfNoneIsThere(existingProfiles)
            Return existingProfiles
        End Function

        ''' <summary>
        ''' The list custom profile is checked second, so when it is missing it is appended right
        ''' after the list auto profile is handled.
        ''' </summary>
        Public Shared Function ResetListProfiles(existingProfiles As ViewingProfileCollection) As ViewingProfileCollection
            ReplaceExistingWithDefault(existingProfiles, ProfileDefinitionGenerator.CreateListAutoProfile)
            LoadOrCreateListCustomProfile(existingProfiles, ProfileDefinitionGenerator.CreateListCustomProfile)
            ReplaceExistingWithDefault(existingProfiles, ProfileDefinitionGenerator.CreateAccuGoldGeneralProfile)
            ReplaceExistingWithDefault(existingProfiles, ProfileDefinitionGenerator.CreateAccuGoldAllProfile)
            ReplaceExistingWithDefault(existingProfiles, ProfileDefinitionGenerator.CreateAccuGoldLegacyCompatibleProfile)
            ReplaceExistingWithDefault(existingProfiles, ProfileDefinitionGenerator.CreateNordicMsProfile)
            ReplaceExistingWithDefault(existingProfiles, ProfileDefinitionGenerator.CreateNordicIcProfile)
            ReplaceExistingWithDefault(existingProfiles, ProfileDefinitionGenerator.CreateNordicMsIcProfile)
            Return existingProfiles
        End Function

        Private Shared Sub AddNewCustomProfileIfNoneIsThere(profiles As ViewingProfileCollection)
            ' An exact type comparison, so instances of classes derived from CustomProfile do not
            ' count here.
            If profiles.Where(Function(p) p.GetType() Is GetType(CustomProfile)).Count() = 0 Then
                profiles.Add(ProfileDefinitionGenerator.CreateNewCustomProfile)
            End If
        End Sub

        Private Shared Sub ReplaceExistingWithDefault(existingProfiles As ViewingProfileCollection, defaultProfile As ViewingProfile)
            ' Matching uses the collection's own Contains and IndexOf equality, so a stored
            ' profile judged equal is replaced rather than duplicated.
            If Not existingProfiles.Contains(defaultProfile) Then
                existingProfiles.Add(defaultProfile)
                Return
            End If

            Dim indexOfProfile As Integer = existingProfiles.IndexOf(defaultProfile)
            ' Writing at the found index keeps the profile's position in the collection unchanged.
            existingProfiles(indexOfProfile) = defaultProfile
        End Sub

        Private Shared Sub LoadOrCreateListCustomProfile(existingProfiles As ViewingProfileCollection, defaultProfile As ViewingProfile)
            ' Unlike the exact type check in AddNewCustomProfileIfNoneIsThere, TypeOf also accepts
            ' derived types.
            If existingProfiles.Where(Function(p) TypeOf (p) Is CustomProfile).Count() = 0 Then
                existingProfiles.Add(ProfileDefinitionGenerator.CreateListCustomProfile)
            End If
        End Sub
    End Class
End Namespace
