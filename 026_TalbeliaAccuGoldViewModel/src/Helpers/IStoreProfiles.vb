' Persists viewing profiles: it saves a collection, loads profiles alone or merged with the
' predefined ones, and creates new custom profiles.
Imports Obdedex.MeasurementFramework.Profiles

Namespace Helpers
Public Interface IStoreProfiles
    Sub SaveProfiles(ByVal profiles As ViewingProfileCollection)
    Function LoadAndMergeWithPredefined() As ViewingProfileCollection
    Function LoadProfiles() As ViewingProfileCollection
    Function CreateNewCustomProfile() As CustomProfile
End Interface
End Namespace
