' Factory contract that produces a wave result translator for one given single measurement.
Imports Obdedex.MeasurementFramework.Measurement

Public Interface IMeasurementWaveResultTranslatorFactory
    Function Create(currentMeasurement As SingleMeasurement) As MeasurementWaveResultTranslatorBase
End Interface
