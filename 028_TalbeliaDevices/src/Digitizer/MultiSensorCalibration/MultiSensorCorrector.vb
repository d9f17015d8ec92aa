' Applies a correction supplied by an IMultisensorCorrectionBase to measured voltage, dose and HVL
' values, either singly or as waveforms. Voltage and HVL each pass through a quadratic in kV or
' mm. Dose is multiplied by one factor, computed once in the constructor from the HVL given there,
' so later HVL values don't change it. Each path returns its input unchanged when the correction
' reports identity for that quantity.
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.MultiSensorCalibration

Public Class MultiSensorCorrector
    Private ReadOnly _correction As IMultisensorCorrectionBase
    ''' <summary>
    ''' The HVL in meters given at construction drives both the dose factor and the parameterless
    ''' CorrectHVL.
    ''' </summary>
    Private ReadOnly _uncorrectedHvlInMeters As Double
    Private _doseScaleFactor As Double

    Public Sub New(correction As IMultisensorCorrectionBase, hvlInMeters As Double)
        _correction = correction
        _uncorrectedHvlInMeters = hvlInMeters
        CalculateDoseFactor()
    End Sub

    Public Function CorrectVoltage(voltageInVolts As Double) As Double 
        If _correction.IsVoltageIdentity() Then Return voltageInVolts
        ' Zero stays zero instead of mapping to the additive factor. With quadratic 0, linear 1.1
        ' and additive -2, 50000 V becomes 50 kV, then 1.1*50 - 2 = 53 kV, returned as 53000 V.
        If voltageInVolts = 0.0 Then Return 0.0
        Dim voltageInkV As Double = voltageInVolts / 1000.0
        Return (_correction.kVQuadraticFactor * voltageInkV ^ 2 + _correction.kVLinearFactor * voltageInkV + _correction.kVAdditiveFactor) * 1000.0
    End Function

    Public Function CorrectDose(doseInGray As Double) As Double 
        Return doseInGray * _doseScaleFactor
    End Function

    Public Function CorrectHVL() As Double 
        Return CorrectHVL(_uncorrectedHvlInMeters)
    End Function

    Public Function CorrectHVL(hvlInMeters As Double) As Double 
        If _correction.IsHvlIdentity() Then Return hvlInMeters
        ' Uses the same shape in millimeters: 0.0025 m becomes 2.5 mm, and the polynomial result
        ' is divided by 1000 to return meters.
        If hvlInMeters = 0.0 Then Return 0.0
        Dim hvlInMillimeters As Double = hvlInMeters * 1000.0
        Return (_correction.HVLQuadraticFactor * hvlInMillimeters ^ 2 + _correction.HVLLinearFactor * hvlInMillimeters + _correction.HVLAdditiveFactor) / 1000.0
    End Function

    Public Function IsDoseWaveCorrectionNeeded() As Boolean 
        Return Not _correction.IsDoseIdentity()
    End Function

    Public Function CorrectDoseWave(doseWave() As Single) As Single() 
        If IsDoseWaveCorrectionNeeded() Then
            ' Corrects each element in place, in parallel and independently of the others, and
            ' returns the same array.
            Threading.Tasks.Parallel.For(0, doseWave.Length,
                                                   Sub(index As Long)
                                                       doseWave(index) = CorrectDose(doseWave(index))
                                                   End Sub
            )
        End If
        Return doseWave
    End Function

    Public Function IsKVWaveCorrectionNeeded() As Boolean 
        Return Not _correction.IsVoltageIdentity()
    End Function

    Public Function CorrectKVWave(kvWave() As Single) As Single() 
        If IsKVWaveCorrectionNeeded() Then
            Threading.Tasks.Parallel.For(0, kvWave.Length,
                                                   Sub(index As Long)
                                                       ' Only positive samples are corrected, so zero and
                                                       ' negative samples stay as they are.
                                                       If kvWave(index) > 0F Then
                                                           kvWave(index) = CorrectVoltage(kvWave(index))
                                                       End If
                                                   End Sub
            )
        End If
        Return kvWave
    End Function

    Private Sub CalculateDoseFactor() 
        _doseScaleFactor = 1.0
        ' With an identity correction or a non-positive HVL, the factor stays at 1.
        If _correction.IsDoseIdentity() OrElse _uncorrectedHvlInMeters <= 0.0 Then Return
        Dim hvlInMm As Double = _uncorrectedHvlInMeters * 1000.0
        ' For example, an HVL of 0.0025 m gives hvlInMm 2.5 and a factor of quadratic*6.25 +
        ' linear*2.5 + additive.
        _doseScaleFactor = _correction.DoseQuadraticFactor * hvlInMm ^ 2 + _correction.DoseLinearFactor * hvlInMm + _correction.DoseAdditiveFactor
        ' A non-positive result falls back to 1, so the factor is always positive and never zeroes
        ' a dose or flips its sign.
        If _doseScaleFactor <= 0.0 Then _doseScaleFactor = 1.0
    End Sub
End Class
End Namespace
