' Builds an automatic profile adjuster for a viewing profile, pairing a new mapper of the caller's
' chosen type with an evaluator of modality, total duration and combo mode.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
Public NotInheritable Class AutomaticProfileAdjusterFactory
    ''' <summary>
    ''' The private constructor leaves the shared Create method as the only entry point.
    ''' </summary>
    Private Sub New()

    End Sub

    Public Shared Function Create(Of T As {New, MeasurementPropertiesToProfileMapper})(autoProfile As ViewingProfile) As AutomaticProfileAdjuster
        ' The flashlight-and-fluoroscopy modality is passed to the evaluator as its enum name
        ' string, not as the enum value.
        Dim characteristicEvaluator As New MeasurementCharacteristicEvaluator(ItemTypes.Modality, ItemTypes.TotalDuration, ItemTypes.IsComboModeEnabled, Modality.FlashlightAndFluoroscopy.ToString)
        ' The New constraint on T lets each call construct its own mapper.
        Dim mapper = New T
        Return New AutomaticProfileAdjuster(autoProfile, mapper, characteristicEvaluator)
    End Function
End Class
End Namespace
