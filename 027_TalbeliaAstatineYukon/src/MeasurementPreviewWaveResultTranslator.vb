' Builds the wave values for preview measurements: each gets five significant digits and a
' NuggetPreviewWave made from the same wave data as its altered wave.
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Units

Public Class MeasurementPreviewWaveResultTranslator
    Inherits MeasurementWaveResultTranslatorBase

    Sub New(currentMeasurement As SingleMeasurement)
        MyBase.New(currentMeasurement)
    End Sub

    Protected Overrides Function CreateValueOfWave(waveData As WaveData, unit As AtomUnit) As ValueOfWave
        ' Both the value and its altered wave are built from the same waveData argument.
        Return New ValueOfWave(waveData, SignificantDigits.Five, unit) With {.AlteredWave = New NuggetPreviewWave(waveData)}
    End Function
End Class
