Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session
Imports Talbelia.Devices.CommonTypes.Profiles
Imports Talbelia.Devices.AccuGold.Definitions


Namespace ViewModels

''' <summary>
''' Results grid for the companion app. It starts on the automatic column profile, and the user
''' comment and start time columns are always excluded.
''' </summary>
Public Class CompanionGridProfileContainer : Inherits GridProfileContainer

    Public Sub New( _
            ByVal settingsWrapper As SettingsWrapper)
        MyBase.New(ProfileDefinitionGenerator.CreateCompanionListAutoProfile(), settingsWrapper)
        ' Never show UserComment column in companion app
        Me.AutoColumnsProfileAdjuster.DoNotIncludeTypes.Add(ItemTypes.UserComment)

        ' The start time in companion app contains information of the start of the peroid corresponding to a series. This is 
        ' not relevant in companion app (in GC2 the start time is time of triggering of measurement in series) - Never show start
        ' time column.
        AutoColumnsProfileAdjuster.DoNotIncludeTypes.Add(ItemTypes.StartTime)
        ' Selected only after both exclusions are registered on the adjuster.
        Me.SelectedColumnPreset = Me.AutoColumnsProfile
    End Sub

End Class

End Namespace
