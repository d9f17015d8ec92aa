' Builds the built-in table of digitizer trigger settings, one entry for each pairing of six
' trigger sources with four trigger levels. Create allocates an empty TriggerSettingsMap and fills
' it from private shared builder functions. Each builder constructs a new
' Digitizer.TriggerSettings on every call. The DAP chamber builders start from the ion chamber
' builders and change only the source. The result is the kind of map that
' TriggerSettingsMapUpdater.Update can later overlay field by field.
Imports Talbelia.Devices.AccuGold.Definitions

Public Class DefaultTriggerSettingsMapFactory
    Implements ICreateATriggerSettingsMap

    ''' <summary>
    ''' Realtime update block counts per level are High 5, Standard 10, Low 15 and Free 15. Only
    ''' DAPCheckPlusSensorHigh reads the High constant. The DoseDiode, IonChamber and MultiSensor
    ''' High builders write a literal 5, so changing this constant alone leaves them at 5.
    ''' </summary>
    Private Const DefaultRealtimeUpdateBlockCountHigh As Integer = 5
    Private Const DefaultRealtimeUpdateBlockCountStd As Integer = 10
    Private Const DefaultRealtimeUpdateBlockCountLow As Integer = 15
    ''' <summary>
    ''' Free has the same value as Low (15) but is its own constant. The four Free builders can
    ''' therefore be retuned without touching the Low entries.
    ''' </summary>
    Private Const DefaultRealtimeUpdateBlockCountFree As Integer = 15

    ''' <summary>
    ''' Each call returns a new map with 24 entries (six sources times four levels). Because the map
    ''' starts empty, every Add succeeds. A second line for a source and level already listed would
    ''' make Dictionary.Add throw ArgumentException.
    ''' </summary>
    Public Function Create() As TriggerSettingsMap Implements ICreateATriggerSettingsMap.Create

        Dim settingsMap As New TriggerSettingsMap

        settingsMap.AddTriggerSettings(TriggerSource.MultiSensor, TriggerLevel.Free, MultiSensorFree)
        settingsMap.AddTriggerSettings(TriggerSource.MultiSensor, TriggerLevel.Low, MultiSensorLow)
        settingsMap.AddTriggerSettings(TriggerSource.MultiSensor, TriggerLevel.Standard, MultiSensorStandard)
        settingsMap.AddTriggerSettings(TriggerSource.MultiSensor, TriggerLevel.High, MultiSensorHigh)

        settingsMap.AddTriggerSettings(TriggerSource.IonChamber, TriggerLevel.Free, IonChamberFree)
        settingsMap.AddTriggerSettings(TriggerSource.IonChamber, TriggerLevel.Low, IonChamberLow)
        settingsMap.AddTriggerSettings(TriggerSource.IonChamber, TriggerLevel.Standard, IonChamberStandard)
        settingsMap.AddTriggerSettings(TriggerSource.IonChamber, TriggerLevel.High, IonChamberHigh)

        ' The DAP chamber entries are the ion chamber entries with only TriggerSource changed, so
        ' their thresholds, filters and counts follow the ion chamber builders.
        settingsMap.AddTriggerSettings(TriggerSource.DAPChamber, TriggerLevel.Free, DAPChamberFree)
        settingsMap.AddTriggerSettings(TriggerSource.DAPChamber, TriggerLevel.Low, DAPChamberLow)
        settingsMap.AddTriggerSettings(TriggerSource.DAPChamber, TriggerLevel.Standard, DAPChamberStandard)
        settingsMap.AddTriggerSettings(TriggerSource.DAPChamber, TriggerLevel.High, DAPChamberHigh)

        settingsMap.AddTriggerSettings(TriggerSource.DoseDiod, TriggerLevel.Free, DoseDiodFree)
        settingsMap.AddTriggerSettings(TriggerSource.DoseDiod, TriggerLevel.Low, DoseDiodeLow)
        settingsMap.AddTriggerSettings(TriggerSource.DoseDiod, TriggerLevel.Standard, DoseDiodeStandard)
        settingsMap.AddTriggerSettings(TriggerSource.DoseDiod, TriggerLevel.High, DoseDiodeHigh)

        ' Light has one configuration for all levels. LightStandard is called four times, giving
        ' four separate objects whose TriggerLevel property reads Standard even under the Free,
        ' Low and High keys. Code that reads the level from the value instead of the key sees
        ' Standard.
        settingsMap.AddTriggerSettings(TriggerSource.Light, TriggerLevel.Free, LightStandard)
        settingsMap.AddTriggerSettings(TriggerSource.Light, TriggerLevel.Low, LightStandard)
        settingsMap.AddTriggerSettings(TriggerSource.Light, TriggerLevel.Standard, LightStandard)
        settingsMap.AddTriggerSettings(TriggerSource.Light, TriggerLevel.High, LightStandard)

        settingsMap.AddTriggerSettings(TriggerSource.DAPCheckPlusSensor, TriggerLevel.Free, DAPCheckPlusSensorFree)
        settingsMap.AddTriggerSettings(TriggerSource.DAPCheckPlusSensor, TriggerLevel.Low, DAPCheckPlusSensorLow)
        settingsMap.AddTriggerSettings(TriggerSource.DAPCheckPlusSensor, TriggerLevel.Standard, DAPCheckPlusSensorStandard)
        settingsMap.AddTriggerSettings(TriggerSource.DAPCheckPlusSensor, TriggerLevel.High, DAPCheckPlusSensorHigh)

        Return settingsMap
    End Function

    ''' <summary>
    ''' Light starts on a threshold of 16, stops at 0 and filters 1000 samples on both edges. Its
    ''' integration offsets are plus and minus 0.1 s. As in every builder here, the stop offset is
    ''' the negative of the start offset. SubsequentZeroInitBlockCount is -3, the same value as the
    ''' DoseDiode, IonChamber and MultiSensor High entries.
    ''' </summary>
    Private Shared Function LightStandard() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
            .TriggerSource = TriggerSource.Light,
            .TriggerLevel = TriggerLevel.Standard,
            .TriggerChannel = DigitizerInput.Light,
            .StartThreshold = 16,
            .StopThreshold = 0,
            .StartTimeFilterSamples = 1000,
            .StopTimeFilterSamples = 1000,
            .IntegrationStartOffsetSeconds = 0.1,
            .IntegrationStopOffsetSeconds = -0.1,
            .InitialZeroInitBlockCount = 25,
            .SubsequentZeroInitBlockCount = -3,
            .RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountStd,
            .RelativeStopThreshold = 1.14
        }
    End Function

    ''' <summary>
    ''' StartThreshold 1667 is about four times Standard's 419, and StopThreshold 560 is about a
    ''' third of 1667. MultiSensorHigh uses the same pair. SubsequentZeroInitBlockCount is -3 here,
    ''' against 5 at Standard.
    ''' </summary>
    Private Shared Function DoseDiodeHigh() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
                .TriggerSource = TriggerSource.DoseDiod,
                .TriggerLevel = TriggerLevel.High,
                .TriggerChannel = DigitizerInput.DoseDiode,
                .StartThreshold = 1667,
                .StopThreshold = 560,
                .StartTimeFilterSamples = 6,
                .StopTimeFilterSamples = 6,
                .IntegrationStartOffsetSeconds = 0.005,
                .IntegrationStopOffsetSeconds = -0.005,
                .InitialZeroInitBlockCount = 5,
                .SubsequentZeroInitBlockCount = -3,
                .RelativeStopThreshold = 1.368,
                .RealtimeUpdateBlockCount = 5
                }
    End Function

    ''' <summary>
    ''' Thresholds of 419 and 140 keep the roughly three-to-one start-to-stop ratio seen in most
    ''' levelled entries. Both zero-init counts are 5, and the update count comes from the Standard
    ''' constant, 10.
    ''' </summary>
    Private Shared Function DoseDiodeStandard() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
            .TriggerSource = TriggerSource.DoseDiod,
            .TriggerLevel = TriggerLevel.Standard,
            .TriggerChannel = DigitizerInput.DoseDiode,
            .StartThreshold = 419,
            .StopThreshold = 140,
            .StartTimeFilterSamples = 6,
            .StopTimeFilterSamples = 6,
            .IntegrationStartOffsetSeconds = 0.005,
            .IntegrationStopOffsetSeconds = -0.005,
            .InitialZeroInitBlockCount = 5,
            .SubsequentZeroInitBlockCount = 5,
            .RelativeStopThreshold = 1.368,
            .RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountStd
        }
    End Function

    ''' <summary>
    ''' Low drops the thresholds to 84 and 28 but lengthens only the start filter, to 300 samples;
    ''' the stop filter stays at 8. Both zero-init counts rise to 25.
    ''' </summary>
    Private Shared Function DoseDiodeLow() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
        .TriggerSource = TriggerSource.DoseDiod,
        .TriggerLevel = TriggerLevel.Low,
        .TriggerChannel = DigitizerInput.DoseDiode,
               .StartThreshold = 84,
        .StopThreshold = 28,
        .StartTimeFilterSamples = 300,
        .StopTimeFilterSamples = 8,
        .IntegrationStartOffsetSeconds = 0.005,
        .IntegrationStopOffsetSeconds = -0.005,
        .InitialZeroInitBlockCount = 25,
        .SubsequentZeroInitBlockCount = 25,
        .RelativeStopThreshold = 1.368,
        .RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountLow
         }
    End Function

    ''' <summary>
    ''' This is the Free pattern, repeated for IonChamber, MultiSensor and DAPCheckPlusSensor: start
    ''' and stop thresholds of 0, RelativeStopThreshold 1, 25-block zero-init counts and
    ''' MaxZeroRefineBlockCount set explicitly to 0. Only the Free builders set
    ''' MaxZeroRefineBlockCount; every other builder leaves it at what the TriggerSettings
    ''' constructor gives.
    ''' </summary>
    Private Shared Function DoseDiodFree() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
                        .TriggerSource = TriggerSource.DoseDiod,
                        .TriggerLevel = TriggerLevel.Free,
                        .TriggerChannel = DigitizerInput.DoseDiode,
                        .StartThreshold = 0,
                        .StopThreshold = 0,
                        .StartTimeFilterSamples = 6,
                        .StopTimeFilterSamples = 8,
                        .IntegrationStartOffsetSeconds = 0.005,
                        .IntegrationStopOffsetSeconds = -0.005,
                        .MaxZeroRefineBlockCount = 0,
                        .InitialZeroInitBlockCount = 25,
                        .SubsequentZeroInitBlockCount = 25,
                        .RelativeStopThreshold = 1,
                        .RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountFree
        }
    End Function

    ''' <summary>
    ''' StartThreshold 16780 is ten times Standard's 1678. StopThreshold 4000 is not a third of it,
    ''' as the Standard and Low stops are. The start filter is 14 samples against a stop filter of
    ''' 8.
    ''' </summary>
    Private Shared Function IonChamberHigh() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
.TriggerSource = TriggerSource.IonChamber,
.TriggerLevel = TriggerLevel.High,
.TriggerChannel = DigitizerInput.IonChamber,
.StartThreshold = 16780,
.StopThreshold = 4000,
.StartTimeFilterSamples = 14,
.StopTimeFilterSamples = 8,
.IntegrationStartOffsetSeconds = 0.005,
.IntegrationStopOffsetSeconds = -0.005,
.InitialZeroInitBlockCount = 5,
.SubsequentZeroInitBlockCount = -3,
.RelativeStopThreshold = 1.368,
.RealtimeUpdateBlockCount = 5
}
    End Function

    ''' <summary>
    ''' Standard uses 20-sample filters on both edges, longer than the 14 and 8 of the High and Free
    ''' ion chamber entries.
    ''' </summary>
    Private Shared Function IonChamberStandard() As Digitizer.TriggerSettings

        Return New Digitizer.TriggerSettings() With {.TriggerSource = TriggerSource.IonChamber,
            .TriggerLevel = TriggerLevel.Standard,
            .TriggerChannel = DigitizerInput.IonChamber,
            .StartThreshold = 1678,
            .StopThreshold = 560,
            .StartTimeFilterSamples = 20,
            .StopTimeFilterSamples = 20,
            .IntegrationStartOffsetSeconds = 0.005,
            .IntegrationStopOffsetSeconds = -0.005,
            .InitialZeroInitBlockCount = 5,
            .SubsequentZeroInitBlockCount = 5,
            .RelativeStopThreshold = 1.368,
            .RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountStd
    }
    End Function

    ''' <summary>
    ''' Low pairs the smallest ion chamber thresholds, 84 and 28, with the longest filters in the
    ''' table, 600 samples each, and 25-block zero-init counts.
    ''' </summary>
    Private Shared Function IonChamberLow() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
.TriggerSource = TriggerSource.IonChamber,
.TriggerLevel = TriggerLevel.Low,
.TriggerChannel = DigitizerInput.IonChamber,
.StartThreshold = 84,
.StopThreshold = 28,
.StartTimeFilterSamples = 600,
.StopTimeFilterSamples = 600,
.IntegrationStartOffsetSeconds = 0.005,
.IntegrationStopOffsetSeconds = -0.005,
.InitialZeroInitBlockCount = 25,
.SubsequentZeroInitBlockCount = 25,
.RelativeStopThreshold = 1.368,
.RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountLow
}
    End Function

    ''' <summary>
    ''' This follows the same Free pattern as DoseDiodFree, with the 14 and 8 filter lengths of
    ''' IonChamberHigh; DAPChamberFree copies this result.
    ''' </summary>
    Private Shared Function IonChamberFree() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
.TriggerSource = TriggerSource.IonChamber,
.TriggerLevel = TriggerLevel.Free,
.TriggerChannel = DigitizerInput.IonChamber,
.StartThreshold = 0,
.StopThreshold = 0,
.StartTimeFilterSamples = 14,
.StopTimeFilterSamples = 8,
.IntegrationStartOffsetSeconds = 0.005,
.IntegrationStopOffsetSeconds = -0.005,
.InitialZeroInitBlockCount = 25,
.SubsequentZeroInitBlockCount = 25,
.MaxZeroRefineBlockCount = 0,
.RelativeStopThreshold = 1,
.RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountFree
}
    End Function

    ''' <summary>
    ''' All four DAP chamber builders overwrite TriggerSource only, so TriggerChannel stays
    ''' DigitizerInput.IonChamber. Retuning an ion chamber level in its builder retunes the matching
    ''' DAP chamber level too.
    ''' </summary>
    Private Shared Function DAPChamberFree() As Digitizer.TriggerSettings
        ' IonChamberFree constructs a new object on each call, so setting TriggerSource here
        ' leaves the IonChamber Free entry in the map untouched.
        Dim triggerSettings = IonChamberFree()
        triggerSettings.TriggerSource = TriggerSource.DAPChamber
        Return triggerSettings
    End Function

    Private Shared Function DAPChamberLow() As Digitizer.TriggerSettings
        Dim triggerSettings = IonChamberLow()
        triggerSettings.TriggerSource = TriggerSource.DAPChamber
        Return triggerSettings
    End Function

    Private Shared Function DAPChamberStandard() As Digitizer.TriggerSettings
        Dim triggerSettings = IonChamberStandard()
        triggerSettings.TriggerSource = TriggerSource.DAPChamber
        Return triggerSettings
    End Function

    Private Shared Function DAPChamberHigh() As Digitizer.TriggerSettings
        Dim triggerSettings = IonChamberHigh()
        triggerSettings.TriggerSource = TriggerSource.DAPChamber
        Return triggerSettings
    End Function


    ''' <summary>
    ''' Uses the same 1667 and 560 thresholds as DoseDiodeHigh, with 8-sample filters and the
    ''' literal update count of 5.
    ''' </summary>
    Private Shared Function MultiSensorHigh() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
            .TriggerSource = TriggerSource.MultiSensor,
            .TriggerLevel = TriggerLevel.High,
            .TriggerChannel = DigitizerInput.MultiSensor,
            .StartThreshold = 1667,
            .StopThreshold = 560,
            .StartTimeFilterSamples = 8,
            .StopTimeFilterSamples = 8,
            .IntegrationStartOffsetSeconds = 0.005,
            .IntegrationStopOffsetSeconds = -0.005,
            .InitialZeroInitBlockCount = 5,
            .SubsequentZeroInitBlockCount = -3,
            .RelativeStopThreshold = 1.368,
            .RealtimeUpdateBlockCount = 5
            }
    End Function

    ''' <summary>
    ''' The 84 and 28 here are the values the DoseDiode and IonChamber builders use for Low, not
    ''' Standard.
    ''' </summary>
    Private Shared Function MultiSensorStandard() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
            .TriggerSource = TriggerSource.MultiSensor,
            .TriggerLevel = TriggerLevel.Standard,
            .TriggerChannel = DigitizerInput.MultiSensor,
            .StartThreshold = 84,
            .StopThreshold = 28,
            .StartTimeFilterSamples = 8,
            .StopTimeFilterSamples = 8,
            .IntegrationStartOffsetSeconds = 0.005,
            .IntegrationStopOffsetSeconds = -0.005,
            .InitialZeroInitBlockCount = 5,
            .SubsequentZeroInitBlockCount = 5,
            .RelativeStopThreshold = 1.368,
            .RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountStd
            }
    End Function

    ''' <summary>
    ''' StartThreshold 12 is the lowest of any non-Free entry. This is the only MultiSensor level
    ''' with unequal filters (500 start, 100 stop) and with integration offsets of plus and minus
    ''' 0.05 s instead of 0.005.
    ''' </summary>
    Private Shared Function MultiSensorLow() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
            .TriggerSource = TriggerSource.MultiSensor,
            .TriggerLevel = TriggerLevel.Low,
            .TriggerChannel = DigitizerInput.MultiSensor,
            .StartThreshold = 12,
            .StopThreshold = 4,
            .StartTimeFilterSamples = 500,
            .StopTimeFilterSamples = 100,
            .IntegrationStartOffsetSeconds = 0.05,
            .IntegrationStopOffsetSeconds = -0.05,
            .InitialZeroInitBlockCount = 25,
            .SubsequentZeroInitBlockCount = 25,
            .RelativeStopThreshold = 1.368,
            .RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountLow
    }
    End Function

    ''' <summary>
    ''' Follows the Free pattern with MultiSensor's 8-sample filters.
    ''' </summary>
    Private Shared Function MultiSensorFree() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
            .TriggerSource = TriggerSource.MultiSensor,
            .TriggerLevel = TriggerLevel.Free,
            .TriggerChannel = DigitizerInput.MultiSensor,
            .StartThreshold = 0,
            .StopThreshold = 0,
            .StartTimeFilterSamples = 8,
            .StopTimeFilterSamples = 8,
            .IntegrationStartOffsetSeconds = 0.005,
            .IntegrationStopOffsetSeconds = -0.005,
            .MaxZeroRefineBlockCount = 0,
            .InitialZeroInitBlockCount = 25,
            .SubsequentZeroInitBlockCount = 25,
            .RelativeStopThreshold = 1,
            .RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountFree
            }
    End Function

    ''' <summary>
    ''' All four DAPCheckPlusSensor levels share 500-sample filters, integration offsets of plus and
    ''' minus 0.2 s and 25-block zero-init counts. RelativeStopThreshold is 1 for Free and 1.05 for
    ''' the other levels, where the other sources use 1.368.
    ''' </summary>
    Private Shared Function DAPCheckPlusSensorFree() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
            .TriggerSource = TriggerSource.DAPCheckPlusSensor,
            .TriggerLevel = TriggerLevel.Free,
            .TriggerChannel = DigitizerInput.DapCheckPlusSensor,
            .StartThreshold = 0,
            .StopThreshold = 0,
            .StartTimeFilterSamples = 500,
            .StopTimeFilterSamples = 500,
            .IntegrationStartOffsetSeconds = 0.2,
            .IntegrationStopOffsetSeconds = -0.2,
            .InitialZeroInitBlockCount = 25,
            .SubsequentZeroInitBlockCount = 25,
            .MaxZeroRefineBlockCount = 0,
            .RelativeStopThreshold = 1,
            .RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountFree
    }
    End Function

    ''' <summary>
    ''' Start thresholds step by a factor of ten across the levels: 17 Low, 170 Standard, 1700 High,
    ''' with stops of 6, 60 and 600.
    ''' </summary>
    Private Shared Function DAPCheckPlusSensorLow() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
            .TriggerSource = TriggerSource.DAPCheckPlusSensor,
            .TriggerLevel = TriggerLevel.Low,
            .TriggerChannel = DigitizerInput.DapCheckPlusSensor,
            .StartThreshold = 17,
            .StopThreshold = 6,
            .StartTimeFilterSamples = 500,
            .StopTimeFilterSamples = 500,
            .IntegrationStartOffsetSeconds = 0.2,
            .IntegrationStopOffsetSeconds = -0.2,
            .InitialZeroInitBlockCount = 25,
            .SubsequentZeroInitBlockCount = 25,
            .RelativeStopThreshold = 1.05,
            .RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountLow
    }
    End Function

    Private Shared Function DAPCheckPlusSensorStandard() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
            .TriggerSource = TriggerSource.DAPCheckPlusSensor,
            .TriggerLevel = TriggerLevel.Standard,
            .TriggerChannel = DigitizerInput.DapCheckPlusSensor,
            .StartThreshold = 170,
            .StopThreshold = 60,
            .StartTimeFilterSamples = 500,
            .StopTimeFilterSamples = 500,
            .IntegrationStartOffsetSeconds = 0.2,
            .IntegrationStopOffsetSeconds = -0.2,
            .InitialZeroInitBlockCount = 25,
            .SubsequentZeroInitBlockCount = 25,
            .RelativeStopThreshold = 1.05,
            .RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountStd
    }
    End Function

    ''' <summary>
    ''' This is the only builder that reads DefaultRealtimeUpdateBlockCountHigh (5). It is also the
    ''' only High entry that keeps SubsequentZeroInitBlockCount at 25 rather than -3.
    ''' </summary>
    Private Shared Function DAPCheckPlusSensorHigh() As Digitizer.TriggerSettings
        Return New Digitizer.TriggerSettings() With {
                    .TriggerSource = TriggerSource.DAPCheckPlusSensor,
                    .TriggerLevel = TriggerLevel.High,
                    .TriggerChannel = DigitizerInput.DapCheckPlusSensor,
                    .StartThreshold = 1700,
                    .StopThreshold = 600,
                    .StartTimeFilterSamples = 500,
                    .StopTimeFilterSamples = 500,
                    .IntegrationStartOffsetSeconds = 0.2,
                    .IntegrationStopOffsetSeconds = -0.2,
                    .InitialZeroInitBlockCount = 25,
                    .SubsequentZeroInitBlockCount = 25,
                    .RelativeStopThreshold = 1.05,
                    .RealtimeUpdateBlockCount = DefaultRealtimeUpdateBlockCountHigh
    }
    End Function
End Class
