Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

''' <summary>
''' Copy wave arrays from broker response message into measurement
''' and adds additional information which are necessary for display
''' </summary>
Public Class MeasurementPreviewWaveResultTranslator
    Inherits MeasurementWaveResultTranslatorBase

    Public Sub New(currentMeasurement As SingleMeasurement)
        MyBase.New(currentMeasurement)
    End Sub

    ''' <summary>
    ''' The preview value uses five significant digits and carries the same wave data again as
    ''' its altered wave.
    ''' </summary>
    Protected Overrides Function CreateValueOfWave(waveData As WaveData, unit As AtomUnit) As ValueOfWave
        Return New ValueOfWave(waveData, SignificantDigits.Five, unit) With {.AlteredWave = New NuggetPreviewWave(waveData)}
    End Function
End Class
