' Builds an AutomaticProfileAdjuster for the given viewing profile, pairing it with an evaluator
' configured with the Modality item, the Mammo modality name and the TotalDuration item, and with
' a property mapper bound to the AccuGold device type.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Measurement

Public NotInheritable Class AutomaticProfileAdjusterFactory
    ''' <summary>creates an instance of AutomaticProfileAdjuster</summary>
    Public Shared Function Create(ByVal autoProfile As ViewingProfile) As AutomaticProfileAdjuster
        Dim characteristicEvaluator As New MeasurementCharacteristicEvaluator(ItemTypes.Modality, Modality.Mammo.ToString(), ItemTypes.TotalDuration)
        Dim toProfileMapper As New MeasurementPropertiesToProfileMapper(DeviceTypes.AccuGoldDevice)
        Return New AutomaticProfileAdjuster(autoProfile, toProfileMapper, characteristicEvaluator)
    End Function
End Class
