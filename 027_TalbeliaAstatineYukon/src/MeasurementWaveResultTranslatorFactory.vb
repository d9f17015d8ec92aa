Imports Obdedex.MeasurementFramework.Measurement

''' <summary>
''' Factory class for measurement wave result translators.
''' </summary>
''' <typeparam name="T">Type of wave result translator.</typeparam>
Public Class MeasurementWaveResultTranslatorFactory(Of T As MeasurementWaveResultTranslatorBase)
    Implements IMeasurementWaveResultTranslatorFactory

    Private _registeredTypes As Dictionary(Of Type, Func(Of SingleMeasurement, MeasurementWaveResultTranslatorBase))

    ''' <summary>
    ''' Creates a new instance of the <see cref="MeasurementWaveResultTranslatorFactory(Of T)" /> class and will register all supported types.
    ''' </summary>
    Public Sub New()
        ' Each supported translator type needs an entry here; Create only finds types listed in
        ' this table.
        _registeredTypes = New Dictionary(Of Type, Func(Of SingleMeasurement, MeasurementWaveResultTranslatorBase)) From {
            {GetType(MeasurementFullWaveResultTranslator), Function(m) New MeasurementFullWaveResultTranslator(m)},
            {GetType(MeasurementPreviewWaveResultTranslator), Function(m) New MeasurementPreviewWaveResultTranslator(m)}
        }
    End Sub

    ''' <summary>
    ''' Creates a new instance of the registered measurement wave result translator.
    ''' </summary>
    ''' <param name="currentMeasurement">Current measurement object.</param>
    ''' <returns>The measurement wave result translator.</returns>
    Public Function Create(currentMeasurement As SingleMeasurement) As MeasurementWaveResultTranslatorBase Implements IMeasurementWaveResultTranslatorFactory.Create
        ' Looks up GetType(T) exactly, so T must be one of the two registered types. Any other T,
        ' including a subclass of one of them, throws KeyNotFoundException here.
        Return _registeredTypes(GetType(T)).Invoke(currentMeasurement)
    End Function

End Class
