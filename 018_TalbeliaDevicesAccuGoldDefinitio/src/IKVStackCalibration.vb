' Describes a kV stack calibration as a set of numbers: input constants, indexed output tables, a
' base array, and display and visibility flags. It inherits the version-1 calibration header. The
' same object can therefore be returned by IDigitizer.ReadOnSensorCalibrations, checked with
' IMultisensorCorrectionBase.MatchesCalibration and passed to IDigitizer.ApplykVStackCalibration.
Imports Obdedex.MeasurementFramework


Public Interface IKVStackCalibration
    Inherits IMultisensorCalibrationHeaderVersion1

#Region " Input Constants "
    ''' <summary>
    ''' Typed Double like the other input constants, so even a whole count travels as a
    ''' floating-point value.
    ''' </summary>
    Property Iterations As Double


    Property kVConverge As Double
    Property FilterConverge As Double
    Property StartmmAl As Double
    Property ResetmmAl As Double
    Property MaxmmAl As Double
    Property MinmmAl As Double
    Property SwitchFastkV As Double
    Property SwitchSlowkV As Double
    Property ThickSwitch As Double
    Property StartkV As Double
    Property MinkV As Double
    Property MaxkV As Double
    Property NoiseThresholdSampleD1 As Double
    Property NoiseThresholdAverageD1 As Double
    Property NoiseThresholdSampleD2 As Double
    Property NoiseThresholdAverageD2 As Double
    Property NoiseThresholdSampleD3 As Double
    Property NoiseThresholdAverageD3 As Double
    Property NoiseThresholdSampleD4 As Double
    Property NoiseThresholdAverageD4 As Double
    Property PPVMinkV1 As Double
    Property PPVMinkV2 As Double
    Property PPVMinkV3 As Double
    Property ScaledMinR1Output As Double
    Property PPVExp1 As Double
    Property PPVExp2 As Double
    Property PPVExp3 As Double
    Property OverrideSwitchFastkV As Double
    Property OverrideMinR1Output As Double

#End Region

#Region " Output Constants "


    ''' <summary>
    ''' Default property, so calibration(row, col) reads or writes R1LowkV; every other table must
    ''' be named explicitly.
    ''' </summary>
    Default Property R1LowkV(ByVal row As Integer, ByVal col As Integer) As Double
    Property R1HighkV(ByVal row As Integer, ByVal col As Integer) As Double
    Property R2LowkV(ByVal row As Integer, ByVal col As Integer) As Double
    Property R2Lowxf(ByVal row As Integer, ByVal col As Integer) As Double
    Property R2Highxf(ByVal row As Integer, ByVal col As Integer) As Double
    ''' <summary>
    ''' Takes a single column index, unlike the two-index tables around it.
    ''' </summary>
    Property R2Norm(ByVal col As Integer) As Double
    Property DoseScaling(ByVal row As Integer, ByVal col As Integer) As Double
    Property HVL(ByVal row As Integer, ByVal col As Integer) As Double
#End Region

#Region " Array Constants "


    ''' <summary>
    ''' A whole two-dimensional array exposed as one property; callers get and replace the array
    ''' itself rather than single cells.
    ''' </summary>
    Property BaseArray As Double(,)

#End Region

#Region " Show Calibration "

    Property EnableShowCalibration As Boolean

#End Region

#Region " Global Setting "


    Property IsHidden As Boolean
#End Region

    Property SensorGeneration As SensorGeneration
End Interface
