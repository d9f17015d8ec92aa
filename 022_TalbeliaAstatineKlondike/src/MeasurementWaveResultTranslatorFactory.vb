' Creates the wave translator chosen by the generic parameter T, so whether translation is full or
' preview is fixed by the closed generic type rather than by an argument. Create looks up
' GetType(T) in a table of constructor delegates and calls it with the measurement. A T that is
' not in the table makes the dictionary throw KeyNotFoundException.
Imports Obdedex.MeasurementFramework.Measurement

Public Class MeasurementWaveResultTranslatorFactory(Of T As MeasurementWaveResultTranslatorBase)
    Implements IMeasurementWaveResultTranslatorFactory

    Private ReadOnly _registeredTypes As New Dictionary(Of Type, Func(Of SingleMeasurement, MeasurementWaveResultTranslatorBase)) From {
                                                                                {GetType(MeasurementFullWaveResultTranslator), Function(m) New MeasurementFullWaveResultTranslator(m)},
                                                                                {GetType(MeasurementPreviewWaveResultTranslator), Function(m) New MeasurementPreviewWaveResultTranslator(m)}
                                                                                }

    Public Function Create(currentMeasurement As SingleMeasurement) As MeasurementWaveResultTranslatorBase Implements IMeasurementWaveResultTranslatorFactory.Create
        Return _registeredTypes(GetType(T))(currentMeasurement)
    End Function
End Class
