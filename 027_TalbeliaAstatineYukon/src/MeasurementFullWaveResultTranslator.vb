Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Measurement

Public Class MeasurementFullWaveResultTranslator
    Inherits MeasurementWaveResultTranslatorBase

    Public Sub New(ByVal currentMeasurement As SingleMeasurement)
        MyBase.New(currentMeasurement)
    End Sub

    ''' <summary>
    ''' SignificantDigits.Five is passed to every ValueOfWave this translator creates, so changing it
    ''' affects all full-wave results.
    ''' </summary>
    Protected Overrides Function CreateValueOfWave(ByVal waveData As WaveData, ByVal unit As AtomUnit) As ValueOfWave
        Return New ValueOfWave(waveData, SignificantDigits.Five, unit)
    End Function


End Class
