' Provides the default ThresholdsAndScaleFactors used for a standard setup, filling all five
' settings for each of the nine inputs. The object is built through its indexed properties, so
' each value lands in the matching row and column of the shared base array. Every threshold
' written here is zero or positive, so both the start and stop modes read as Relative for every
' input.
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer
  Public NotInheritable Class ThresholdsAndScaleFactorsFactory
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns a new, unpinned instance on each call, so the caller owns pinning and changes
    ''' without touching other instances.
    ''' </summary>
    Public Shared Function CreateStandard() As ThresholdsAndScaleFactors
      Dim tsf = New ThresholdsAndScaleFactors()
      tsf.RelativeStopThreshold(DigitizerInput.Power) = 1
      tsf.RelativeStopThreshold(DigitizerInput.LuminoCoverage) = 1
      tsf.RelativeStopThreshold(DigitizerInput.Hrd) = 1
      tsf.RelativeStopThreshold(DigitizerInput.IonChamber) = 1
      tsf.RelativeStopThreshold(DigitizerInput.DAPChamber) = 1
      tsf.RelativeStopThreshold(DigitizerInput.DoseDiode) = 1
      tsf.RelativeStopThreshold(DigitizerInput.Clamp) = 1
      ' Irradiation is the only input with a stop fraction of 0, so IsRelevant reports it as
      ' irrelevant from the start.
      tsf.RelativeStopThreshold(DigitizerInput.Irradiation) = 0
      tsf.RelativeStopThreshold(DigitizerInput.DAPCheckPlus) = 1
      ' Power, LuminoCoverage, Hrd, IonChamber, DAPChamber and DoseDiode share the zero window
      ' 59455–167835. Clamp and DAPCheckPlus have their own windows, and Irradiation spans 0 to
      ' 20000000.
      tsf.UpperZeroLimitOfBlockAverage(DigitizerInput.Power) = 167835
      tsf.UpperZeroLimitOfBlockAverage(DigitizerInput.LuminoCoverage) = 167835
      tsf.UpperZeroLimitOfBlockAverage(DigitizerInput.Hrd) = 167835
      tsf.UpperZeroLimitOfBlockAverage(DigitizerInput.IonChamber) = 167835
      tsf.UpperZeroLimitOfBlockAverage(DigitizerInput.DAPChamber) = 167835
      tsf.UpperZeroLimitOfBlockAverage(DigitizerInput.DoseDiode) = 167835
      tsf.UpperZeroLimitOfBlockAverage(DigitizerInput.Clamp) = 150727
      tsf.UpperZeroLimitOfBlockAverage(DigitizerInput.Irradiation) = 20000000
      tsf.UpperZeroLimitOfBlockAverage(DigitizerInput.DAPCheckPlus) = 8886947
      tsf.LowerZeroLimitOfBlockAverage(DigitizerInput.Power) = 59455
      tsf.LowerZeroLimitOfBlockAverage(DigitizerInput.LuminoCoverage) = 59455
      tsf.LowerZeroLimitOfBlockAverage(DigitizerInput.Hrd) = 59455
      tsf.LowerZeroLimitOfBlockAverage(DigitizerInput.IonChamber) = 59455
      tsf.LowerZeroLimitOfBlockAverage(DigitizerInput.DAPChamber) = 59455
      tsf.LowerZeroLimitOfBlockAverage(DigitizerInput.DoseDiode) = 59455
      tsf.LowerZeroLimitOfBlockAverage(DigitizerInput.Clamp) = 42346
      tsf.LowerZeroLimitOfBlockAverage(DigitizerInput.Irradiation) = 0
      tsf.LowerZeroLimitOfBlockAverage(DigitizerInput.DAPCheckPlus) = 7890269
      ' The value 20000000 is also the one ClearTriggers writes. Power, LuminoCoverage, Hrd,
      ' Irradiation and DAPCheckPlus therefore start out in the same state as after a clear, while
      ' the other four get finite start thresholds.
      tsf.StartThreshold(DigitizerInput.Power) = 20000000
      tsf.StartThreshold(DigitizerInput.LuminoCoverage) = 20000000
      tsf.StartThreshold(DigitizerInput.Hrd) = 20000000
      tsf.StartThreshold(DigitizerInput.IonChamber) = 1678
      tsf.StartThreshold(DigitizerInput.DAPChamber) = 15
      tsf.StartThreshold(DigitizerInput.DoseDiode) = 1678
      tsf.StartThreshold(DigitizerInput.Clamp) = 1678
      tsf.StartThreshold(DigitizerInput.Irradiation) = 20000000
      tsf.StartThreshold(DigitizerInput.DAPCheckPlus) = 20000000
      ' Stop thresholds are 0 for the inputs whose start stays at 20000000, so they match the
      ' ClearTriggers state. IonChamber, DoseDiode and Clamp stop at 1000 and DAPChamber at 15.
      tsf.StopThreshold(DigitizerInput.Power) = 0
      tsf.StopThreshold(DigitizerInput.LuminoCoverage) = 0
      tsf.StopThreshold(DigitizerInput.Hrd) = 0
      tsf.StopThreshold(DigitizerInput.IonChamber) = 1000
      tsf.StopThreshold(DigitizerInput.DAPChamber) = 15
      tsf.StopThreshold(DigitizerInput.DoseDiode) = 1000
      tsf.StopThreshold(DigitizerInput.Clamp) = 1000
      tsf.StopThreshold(DigitizerInput.Irradiation) = 0
      tsf.StopThreshold(DigitizerInput.DAPCheckPlus) = 0
      ' Scale factors differ per input. DoseDiode and Clamp share the same value, and Irradiation
      ' uses 1000.
      tsf.ScaleFactor(DigitizerInput.Power) = 2.70067E-10
      tsf.ScaleFactor(DigitizerInput.LuminoCoverage) = 9.87624E-11
      tsf.ScaleFactor(DigitizerInput.Hrd) = 4.16907E-11
      tsf.ScaleFactor(DigitizerInput.IonChamber) = 1.59778E-10
      tsf.ScaleFactor(DigitizerInput.DAPChamber) = 2.9802322E-07
      tsf.ScaleFactor(DigitizerInput.DoseDiode) = 7.1579555E-05
      tsf.ScaleFactor(DigitizerInput.Clamp) = 7.1579555E-05
      tsf.ScaleFactor(DigitizerInput.Irradiation) = 1000
      tsf.ScaleFactor(DigitizerInput.DAPCheckPlus) = 0.000240803
      Return tsf
    End Function
  End Class
End Namespace
