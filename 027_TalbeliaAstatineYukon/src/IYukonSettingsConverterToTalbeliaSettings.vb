Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

''' <summary>
''' Turns one program setting (item type and chosen value) into the device's settings keys.
''' </summary>
Public Interface IYukonSettingsConverterToTalbeliaSettings
    Function Convert(identifier As ItemType, value As ValueBase) As YukonDataDictionary
End Interface
