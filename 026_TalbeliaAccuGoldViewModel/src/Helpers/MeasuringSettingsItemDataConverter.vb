' Converts a measuring settings item into a list of pairs, each joining a setting's identifier
' with its selected value, by running the item's settings through YukonSettingsConverter.
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.ViewModels

Namespace Helpers
Public Class MeasuringSettingsItemDataConverter
    Public Shared Function GetSettings(item As MeasuringSettingsItem) As List(Of ValueTuple(Of ItemType, ValueBase))
        Dim converter As New YukonSettingsConverter
        Dim yukonSettingsList = converter.Convert(item.Settings)
        GetSettings = (From x In yukonSettingsList Select New ValueTuple(Of ItemType, ValueBase)(x.Identifier, x.SelectedCase)).ToList
    End Function
End Class

End Namespace
