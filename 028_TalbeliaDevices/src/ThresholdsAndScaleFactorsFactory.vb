''' <summary>
''' Factory class to create a ThresholdsAndScaleFactors that is directly loaded with plausible defaults.
''' </summary>
''' <remarks></remarks>
Public Class ThresholdsAndScaleFactorsFactory

    ''' <summary>
    ''' Private constructor, so instances come only from CreateStandard.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>Creates a ThresholdsAndScaleFactors-Object with plausible default data</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateStandard() As ThresholdsAndScaleFactors
        ' Every cell of the new object's array starts at 0, and each of the nine inputs below then
        ' gets all six rows set explicitly.
        Dim retVal As New ThresholdsAndScaleFactors()

        retVal.RelativeStopThreshold(DigitizerInput.kVD1) = 1.0
        retVal.RelativeStopThreshold(DigitizerInput.kVD2) = 1.0
        retVal.RelativeStopThreshold(DigitizerInput.kVD3) = 1.0
        retVal.RelativeStopThreshold(DigitizerInput.kVD4) = 1.0
        retVal.RelativeStopThreshold(DigitizerInput.Aux) = 1.0
        retVal.RelativeStopThreshold(DigitizerInput.Diode) = 1.0
        retVal.RelativeStopThreshold(DigitizerInput.Chamber) = 1.0
        ' Spare gets 0, so IsRelevant is False for Spare and True for every other input listed
        ' here.
        retVal.RelativeStopThreshold(DigitizerInput.Spare) = 0.0
        retVal.RelativeStopThreshold(DigitizerInput.mA) = 1.0

        ' For each input the upper limit is above the lower limit: 167835 over 59455 for the kV
        ' inputs, Aux and Diode, 150727 over 42346 for Chamber, and 20000000 over 0 for Spare.
        retVal.UpperZeroLimitOfBlockAverage(DigitizerInput.kVD1) = 167835
        retVal.UpperZeroLimitOfBlockAverage(DigitizerInput.kVD2) = 167835
        retVal.UpperZeroLimitOfBlockAverage(DigitizerInput.kVD3) = 167835
        retVal.UpperZeroLimitOfBlockAverage(DigitizerInput.kVD4) = 167835
        retVal.UpperZeroLimitOfBlockAverage(DigitizerInput.Aux) = 167835
        retVal.UpperZeroLimitOfBlockAverage(DigitizerInput.Diode) = 167835
        retVal.UpperZeroLimitOfBlockAverage(DigitizerInput.Chamber) = 150727
        retVal.UpperZeroLimitOfBlockAverage(DigitizerInput.Spare) = 20000000
        retVal.UpperZeroLimitOfBlockAverage(DigitizerInput.mA) = 8886947

        retVal.LowerZeroLimitOfBlockAverage(DigitizerInput.kVD1) = 59455
        retVal.LowerZeroLimitOfBlockAverage(DigitizerInput.kVD2) = 59455
        retVal.LowerZeroLimitOfBlockAverage(DigitizerInput.kVD3) = 59455
        retVal.LowerZeroLimitOfBlockAverage(DigitizerInput.kVD4) = 59455
        retVal.LowerZeroLimitOfBlockAverage(DigitizerInput.Aux) = 59455
        retVal.LowerZeroLimitOfBlockAverage(DigitizerInput.Diode) = 59455
        retVal.LowerZeroLimitOfBlockAverage(DigitizerInput.Chamber) = 42346
        retVal.LowerZeroLimitOfBlockAverage(DigitizerInput.Spare) = 0
        retVal.LowerZeroLimitOfBlockAverage(DigitizerInput.mA) = 7890269

        ' A start of 20000000 with a stop of 0 is the same pair ClearTriggers writes, so kVD1 to
        ' kVD3, Spare and mA start out cleared. All start and stop values are non-negative, so
        ' both modes read FloatingAverage for every input.
        retVal.StartThreshold(DigitizerInput.kVD1) = 20000000
        retVal.StartThreshold(DigitizerInput.kVD2) = 20000000
        retVal.StartThreshold(DigitizerInput.kVD3) = 20000000
        retVal.StartThreshold(DigitizerInput.kVD4) = 1678
        retVal.StartThreshold(DigitizerInput.Aux) = 15
        retVal.StartThreshold(DigitizerInput.Diode) = 1678
        retVal.StartThreshold(DigitizerInput.Chamber) = 1678
        retVal.StartThreshold(DigitizerInput.Spare) = 20000000
        retVal.StartThreshold(DigitizerInput.mA) = 20000000

        retVal.StopThreshold(DigitizerInput.kVD1) = 0
        retVal.StopThreshold(DigitizerInput.kVD2) = 0
        retVal.StopThreshold(DigitizerInput.kVD3) = 0
        retVal.StopThreshold(DigitizerInput.kVD4) = 1000
        retVal.StopThreshold(DigitizerInput.Aux) = 15
        retVal.StopThreshold(DigitizerInput.Diode) = 1000
        retVal.StopThreshold(DigitizerInput.Chamber) = 1000
        retVal.StopThreshold(DigitizerInput.Spare) = 0
        retVal.StopThreshold(DigitizerInput.mA) = 0

        ' Each input has its own factor: kVD1 to kVD4 all get different values, while Diode and
        ' Chamber share one.
        retVal.ScaleFactor(DigitizerInput.kVD1) = 2.70067e-10
        retVal.ScaleFactor(DigitizerInput.kVD2) = 9.87624e-11
        retVal.ScaleFactor(DigitizerInput.kVD3) = 4.16907e-11
        retVal.ScaleFactor(DigitizerInput.kVD4) = 1.59778e-10
        retVal.ScaleFactor(DigitizerInput.Aux) = 2.9802322e-07
        retVal.ScaleFactor(DigitizerInput.Diode) = 7.1579555e-05 'x *1e-6
        retVal.ScaleFactor(DigitizerInput.Chamber) = 7.1579555e-05 'x *1e-6
        retVal.ScaleFactor(DigitizerInput.Spare) = 1000.0
        retVal.ScaleFactor(DigitizerInput.mA) = 0.000240803
        ' Returned unpinned, so IsPinned stays False until the caller calls PinInMemory.
        Return retVal
    End Function
End Class
