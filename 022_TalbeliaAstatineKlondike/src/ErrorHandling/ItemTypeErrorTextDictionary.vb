' Maps item types to localized measurement error texts taken from the resource strings.
' BuildDefault builds and returns a new filled instance each time it is called, so callers do not
' share one dictionary.
Imports System.Collections.Generic
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions


Namespace ErrorHandling
Friend NotInheritable Class ItemTypeErrorTextDictionary
    Inherits Dictionary(Of ItemType, String)
    Public Shared Function BuildDefault() As ItemTypeErrorTextDictionary
        ' Each initializer entry goes through Dictionary.Add, so a repeated key would throw
        ' ArgumentException when BuildDefault runs. The DeltaSigmaSignalBad text here is keyed by
        ' item type alone, unlike the per-sensor texts in the tuple-keyed dictionary.
        Return New ItemTypeErrorTextDictionary From
        {
            {ItemTypes.FiltrationIsOutOfRange, My.Resources.DeviceStrings.MeasurementErrorFiltrationIsOutOfRange},
            {ItemTypes.AveragekVIsOutOfRange, My.Resources.DeviceStrings.MeasurementErrorAveragekVIsOutOfRange},
            {ItemTypes.DeltaSigmaSignalBad, My.Resources.DeviceStrings.MeasurementErrorOutOfRange},
            {ItemTypes.SignalIsTooLow, My.Resources.DeviceStrings.MeasurementErrorSignalIsTooLow},
            {ItemTypes.WasLowDoseModeUsed, My.Resources.DeviceStrings.MeasurementErrorWasLowDoseModeUsed},
            {ItemTypes.MeasurementTooShort, My.Resources.DeviceStrings.MeasurementErrorTooShort},
            {ItemTypes.PartialMeasurement, My.Resources.DeviceStrings.MeasurementErrorPartialMeasurement},
            {ItemTypes.IsWaveTooNoisyForPulseDetection, My.Resources.DeviceStrings.MeasurementErrorTooNoisyForPulseDetection}
        }
    End Function
End Class
End Namespace
