Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Units

''' <summary>
''' Wave translator whose values carry the full-resolution wave instead of an aggregated wave.
''' </summary>
Public Class MeasurementFullWaveResultTranslator
    Inherits MeasurementWaveResultTranslatorBase
    Public Sub New(currentMeasurement As SingleMeasurement)
        MyBase.New(currentMeasurement)
    End Sub

    ''' <summary>
    ''' The wave data is wrapped unchanged.
    ''' </summary>
    Protected Overrides Function CreateValueOfWave(waveData As Obdedex.MeasurementFramework.Values.WaveData, unit As AtomUnit) As ValueOfWave
        ' 04.12.2014 Wellenformen müssen nicht median aggregiert werden.
        Return New ValueOfWave(waveData, SignificantDigits.Five, unit)
    End Function
End Class
