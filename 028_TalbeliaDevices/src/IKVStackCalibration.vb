''' <summary>
''' Holds the kV stack calibration for one sensor generation, together with show and hide flags. The
''' scalar settings cover the iteration count, kV and filter convergence limits, mm Al start, reset,
''' minimum and maximum values, the kV start, minimum and maximum with fast and slow switch points
''' and a thickness switch, and sample and average noise thresholds for four D channels. They also
''' cover three PPV minimum-kV and exponent pairs, a scaled minimum R1 output and two overrides. The
''' indexed properties R1HighkV, R2LowkV, R2Lowxf, R2Highxf, DoseScaling and HVL take a row and a
''' column, while R2Norm takes only a column.
''' </summary>
Public Interface IKVStackCalibration

    Property EnableShowCalibration As Boolean

    Property IsHidden As Boolean

    Property SensorGeneration As SensorGeneration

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


    Property R1HighkV(ByVal row As Integer, ByVal col As Integer) As Double

    Property R2LowkV(ByVal row As Integer, ByVal col As Integer) As Double

    Property R2Lowxf(ByVal row As Integer, ByVal col As Integer) As Double

    Property R2Highxf(ByVal row As Integer, ByVal col As Integer) As Double

    Property R2Norm(ByVal col As Integer) As Double

    Property DoseScaling(ByVal row As Integer, ByVal col As Integer) As Double

    Property HVL(ByVal row As Integer, ByVal col As Integer) As Double

End Interface
