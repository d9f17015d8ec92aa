' Holds wave error texts keyed by item type, separate from the measurement error dictionary.
' BuildDefault returns a fresh instance with one entry, for IsLongerThanWaveBuffer.
Imports System.Collections.Generic
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ErrorHandling
Friend NotInheritable Class ItemTypeWaveErrorTextDictionary
    Inherits Dictionary(Of ItemType, String)
    Public Shared Function BuildDefault() As ItemTypeWaveErrorTextDictionary
        Return New ItemTypeWaveErrorTextDictionary From
        {
            {ItemTypes.IsLongerThanWaveBuffer, My.Resources.DeviceStrings.MeasurementWaveErrorIsLongerThanWaveBuffer}
        }
    End Function
End Class
End Namespace
