' Maps a trigger source and a trigger level to preset trigger settings. The shared constructor
' fills a private list with sixteen entries, one per level (FreeRun, Low, Standard, High) for each
' of the sources MultiSensor, IonChamber, DoseDiode and Aux. Each entry names the DigitizerInput
' channel to trigger on, the start and stop thresholds, and the filter sample counts. Map picks
' the first matching entry, writes the requested source and level onto it, and returns it.
Imports Talbelia.Devices.DigitizerInput

Public Class TriggerSettingsMapper

    ''' <summary>
    ''' Filled only by the shared constructor; ReadOnly fixes the list reference, and being private
    ''' keeps the entries out of reach of other code.
    ''' </summary>
    Private Shared ReadOnly _map As List(Of TriggerMapEntry) = New List(Of TriggerMapEntry)

    Shared Sub New()
        ' kVD4, Chamber and Diode resolve through the DigitizerInput import. Any property left out
        ' of an initializer keeps its TriggerSettings default, and no entry sets TriggerSource or
        ' TriggerLevel.
        _map.Add(New TriggerMapEntry(TriggerSource.MultiSensor, TriggerLevel.FreeRun, New TriggerSettings With _
        {
            .TriggerChannel = kVD4,
            .StartThreshold = 0,
            .StopThreshold = 20000000,
            .StartTimeFilterSamples = 8,
            .StopTimeFilterSamples = 8,
            .MaxZeroRefineBlockCount = 0
        }))

        ' Apart from FreeRun, the thresholds rise from Low to High for each source, and the stop
        ' threshold never exceeds the start threshold; here Low starts at 20 and stops at 10.
        _map.Add(New TriggerMapEntry(TriggerSource.MultiSensor, TriggerLevel.Low, New TriggerSettings With _
        {
            .TriggerChannel = kVD4,
            .StartThreshold = 20,
            .StopThreshold = 10,
            .StartTimeFilterSamples = 350,
            .StopTimeFilterSamples = 8,
            .ZeroInitBlockCount = 25
        }))

        ' For MultiSensor and DoseDiode, only the Low entry sets ZeroInitBlockCount; IonChamber
        ' and Aux set it at every level.
        _map.Add(New TriggerMapEntry(TriggerSource.MultiSensor, TriggerLevel.Standard, New TriggerSettings With _
        {
            .TriggerChannel = kVD4,
            .StartThreshold = 84,
            .StopThreshold = 42,
            .StartTimeFilterSamples = 8,
            .StopTimeFilterSamples = 8
        }))

        _map.Add(New TriggerMapEntry(TriggerSource.MultiSensor, TriggerLevel.High, New TriggerSettings With _
        {
            .TriggerChannel = kVD4,
            .StartThreshold = 1667,
            .StopThreshold = 1000,
            .StartTimeFilterSamples = 8,
            .StopTimeFilterSamples = 8
        }))


        ' Each source's FreeRun entry follows the same pattern: start threshold 0, stop threshold
        ' 20000000 and MaxZeroRefineBlockCount 0.
        _map.Add(New TriggerMapEntry(TriggerSource.IonChamber, TriggerLevel.FreeRun, New TriggerSettings With _
        {
            .TriggerChannel = Chamber,
            .StartThreshold = 0,
            .StopThreshold = 20000000,
            .StartTimeFilterSamples = 8,
            .StopTimeFilterSamples = 8,
            .ZeroInitBlockCount = 25,
            .MaxZeroRefineBlockCount = 0
        }))

        ' Low uses a longer start filter than the other levels for MultiSensor, IonChamber and
        ' DoseDiode; here it is 50 samples, against 8 or 14.
        _map.Add(New TriggerMapEntry(TriggerSource.IonChamber, TriggerLevel.Low, New TriggerSettings With _
         {
             .TriggerChannel = Chamber,
             .StartThreshold = 84,
             .StopThreshold = 42,
             .StartTimeFilterSamples = 50,
             .StopTimeFilterSamples = 8,
             .ZeroInitBlockCount = 25
         }))

        ' This is the only entry that sets RelativeStopThreshold; every other combination keeps
        ' the default.
        _map.Add(New TriggerMapEntry(TriggerSource.IonChamber, TriggerLevel.Standard, New TriggerSettings With _
        {
            .TriggerChannel = Chamber,
            .StartThreshold = 1678,
            .StopThreshold = 1000,
            .StartTimeFilterSamples = 14,
            .StopTimeFilterSamples = 8,
            .ZeroInitBlockCount = 25,
            .RelativeStopThreshold = 1.1
        }))

        _map.Add(New TriggerMapEntry(TriggerSource.IonChamber, TriggerLevel.High, New TriggerSettings With _
        {
            .TriggerChannel = Chamber,
            .StartThreshold = 16780,
            .StopThreshold = 4000,
            .StartTimeFilterSamples = 14,
            .StopTimeFilterSamples = 8,
            .ZeroInitBlockCount = 25
        }))


        _map.Add(New TriggerMapEntry(TriggerSource.DoseDiode, TriggerLevel.FreeRun, New TriggerSettings With _
        {
            .TriggerChannel = Diode,
            .StartThreshold = 0,
            .StopThreshold = 20000000,
            .StartTimeFilterSamples = 8,
            .StopTimeFilterSamples = 8,
            .MaxZeroRefineBlockCount = 0
        }))

        _map.Add(New TriggerMapEntry(TriggerSource.DoseDiode, TriggerLevel.Low, New TriggerSettings With _
        {
            .TriggerChannel = Diode,
            .StartThreshold = 84,
            .StopThreshold = 42,
            .StartTimeFilterSamples = 300,
            .StopTimeFilterSamples = 8,
            .ZeroInitBlockCount = 25
        }))

        ' DoseDiode Standard and High are the only entries with 6-sample start and stop filters.
        _map.Add(New TriggerMapEntry(TriggerSource.DoseDiode, TriggerLevel.Standard, New TriggerSettings With _
        {
            .TriggerChannel = Diode,
            .StartThreshold = 419,
            .StopThreshold = 200,
            .StartTimeFilterSamples = 6,
            .StopTimeFilterSamples = 6
        }))

        _map.Add(New TriggerMapEntry(TriggerSource.DoseDiode, TriggerLevel.High, New TriggerSettings With _
        {
            .TriggerChannel = Diode,
            .StartThreshold = 1667,
            .StopThreshold = 1000,
            .StartTimeFilterSamples = 6,
            .StopTimeFilterSamples = 6
        }))


        ' Aux uses 600 start and 25 stop filter samples at every level, and only this FreeRun
        ' entry sets RealtimeUpdateBlockCount.
        _map.Add(New TriggerMapEntry(TriggerSource.Aux, TriggerLevel.FreeRun, New TriggerSettings With _
          {
              .TriggerChannel = DigitizerInput.Aux,
              .StartThreshold = 0,
              .StopThreshold = 20000000,
              .StartTimeFilterSamples = 600,
              .StopTimeFilterSamples = 25,
              .ZeroInitBlockCount = 25,
              .MaxZeroRefineBlockCount = 0,
              .RealtimeUpdateBlockCount = 2
          }))


        ' This is the only entry whose start and stop thresholds are equal, both 30.
        _map.Add(New TriggerMapEntry(TriggerSource.Aux, TriggerLevel.Low, New TriggerSettings With _
         {
             .TriggerChannel = DigitizerInput.Aux,
             .StartThreshold = 30,
             .StopThreshold = 30,
             .StartTimeFilterSamples = 600,
             .StopTimeFilterSamples = 25,
             .ZeroInitBlockCount = 25
         }))

        ' Aux Standard and High use a ZeroInitBlockCount of 3, instead of the 25 found in every
        ' other entry that sets it.
        _map.Add(New TriggerMapEntry(TriggerSource.Aux, TriggerLevel.Standard, New TriggerSettings With _
        {
            .TriggerChannel = DigitizerInput.Aux,
            .StartThreshold = 160,
            .StopThreshold = 100,
            .StartTimeFilterSamples = 600,
            .StopTimeFilterSamples = 25,
            .ZeroInitBlockCount = 3
        }))

        _map.Add(New TriggerMapEntry(TriggerSource.Aux, TriggerLevel.High, New TriggerSettings With _
        {
            .TriggerChannel = DigitizerInput.Aux,
            .StartThreshold = 320,
            .StopThreshold = 300,
            .StartTimeFilterSamples = 600,
            .StopTimeFilterSamples = 25,
            .ZeroInitBlockCount = 3
        }))
    End Sub


    Private Sub New()
    End Sub

    ''' <summary>
    ''' Example: Map(IonChamber, Standard) scans the sixteen entries and returns the Chamber
    ''' settings, with thresholds 1678 and 1000 and RelativeStopThreshold 1.1, and with its source
    ''' and level set to those two arguments.
    ''' </summary>
    Public Shared Function Map(ByVal triggerSource As TriggerSource, ByVal triggerLevel As TriggerLevel) As TriggerSettings

        ' First throws InvalidOperationException for a source and level pair that has no entry; if
        ' two entries shared a key, the earlier one would win.
        Dim settings = _map.Where(Function(item) item.TriggerSource = triggerSource And item.TriggerLevel = triggerLevel).Select(Function(item) item.TriggerSettings).First()
        ' Writing the key here lets callers see which source and level produced the settings,
        ' because the initializers never set them.
        settings.TriggerSource = triggerSource
        settings.TriggerLevel = triggerLevel
        Return settings
    End Function
End Class
