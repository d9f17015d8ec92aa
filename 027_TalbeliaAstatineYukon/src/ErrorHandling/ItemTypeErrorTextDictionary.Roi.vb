Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Astatine.Yukon.My.Resources
Namespace ErrorHandling
''' <summary>
''' The region tables of the item-type texts; the general table is 022's file, built here too.
''' A region's only flag without a sensor-specific text is its too-narrow region.
''' </summary>
Partial Friend NotInheritable Class ItemTypeErrorTextDictionary
  Public Shared Function BuildDefaultRoi1() As ItemTypeErrorTextDictionary
    Return New ItemTypeErrorTextDictionary From {{ItemTypes.RoiIsTooNarrowRoi1, DeviceStrings.MeasurementErrorRoiTooNarrow}}
  End Function

  Public Shared Function BuildDefaultRoi2() As ItemTypeErrorTextDictionary
    Return New ItemTypeErrorTextDictionary From {{ItemTypes.RoiIsTooNarrowRoi2, DeviceStrings.MeasurementErrorRoiTooNarrow}}
  End Function

  Public Shared Function BuildDefaultRoi3() As ItemTypeErrorTextDictionary
    Return New ItemTypeErrorTextDictionary From {{ItemTypes.RoiIsTooNarrowRoi3, DeviceStrings.MeasurementErrorRoiTooNarrow}}
  End Function
End Class
End Namespace
