' Overlays partial trigger settings onto a TriggerSettingsMap, such as one built by
' DefaultTriggerSettingsMapFactory. Update walks the supplied settings and looks up the map entry
' with the same source and level. It copies across each field that carries a real value and writes
' the entry back. A NaN threshold or an Integer.MinValue count means keep the map's value. Each
' field taken over is logged through LogUpdatedSetting, and the shared Log is the only state the
' class keeps.
Imports System.Globalization
Imports Obdedex.LogWrapper

Public NotInheritable Class TriggerSettingsMapUpdater
    Private Shared ReadOnly Log As New Logger(GetType(TriggerSettingsMapUpdater).FullName)

    ''' <summary>
    ''' Every member is Shared, so no instance is needed, and the private constructor keeps outside
    ''' code from creating one.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Mutates target in place and returns that same instance; an empty source returns it
    ''' unchanged. Entries are applied in order, so for two entries with the same source and level
    ''' the later one wins field by field. Only the eight fields tested below are taken over;
    ''' TriggerChannel, both integration offsets and MaxZeroRefineBlockCount keep the map's values.
    ''' </summary>
    Public Shared Function Update(target As TriggerSettingsMap, source As IEnumerable(Of Digitizer.TriggerSettings)) As TriggerSettingsMap
        For Each triggerSettingsFromExistingMap In source
            ' Entries whose source and level are absent from target are skipped without a log
            ' line, so an override cannot add new pairs to the map.
            If target.ContainsTriggerSettings(triggerSettingsFromExistingMap.TriggerSource, triggerSettingsFromExistingMap.TriggerLevel) Then

                Dim updatedTriggerSettings = target.GetTriggerSettings(triggerSettingsFromExistingMap.TriggerSource, triggerSettingsFromExistingMap.TriggerLevel)

                ' NaN marks an unset threshold, and since a comparison with NaN is never True,
                ' Double.IsNaN is needed. Example: IonChamber Standard with StartThreshold 2000
                ' and StopThreshold NaN turns 1678 and 560 into 2000 and 560.
                If Not Double.IsNaN(triggerSettingsFromExistingMap.StartThreshold) Then
                    updatedTriggerSettings.StartThreshold = triggerSettingsFromExistingMap.StartThreshold
                    LogUpdatedSetting(triggerSettingsFromExistingMap.TriggerSource,
                                      triggerSettingsFromExistingMap.TriggerLevel,
                                      "StartThreshold",
                                      triggerSettingsFromExistingMap.StartThreshold)
                End If

                If Not Double.IsNaN(triggerSettingsFromExistingMap.StopThreshold) Then
                    updatedTriggerSettings.StopThreshold = triggerSettingsFromExistingMap.StopThreshold
                    LogUpdatedSetting(triggerSettingsFromExistingMap.TriggerSource,
                                      triggerSettingsFromExistingMap.TriggerLevel,
                                      "StopThreshold",
                                      triggerSettingsFromExistingMap.StopThreshold)
                End If

                If Not Double.IsNaN(triggerSettingsFromExistingMap.RelativeStopThreshold) Then
                    updatedTriggerSettings.RelativeStopThreshold = triggerSettingsFromExistingMap.RelativeStopThreshold
                    LogUpdatedSetting(triggerSettingsFromExistingMap.TriggerSource,
                                      triggerSettingsFromExistingMap.TriggerLevel,
                                      "RelativeStopThreshold",
                                      triggerSettingsFromExistingMap.RelativeStopThreshold)
                End If

                ' Integer.MinValue marks an unset count, so a source value of 0, or a negative
                ' value such as -3, is a real override and is applied.
                If triggerSettingsFromExistingMap.StartTimeFilterSamples <> Integer.MinValue Then
                    updatedTriggerSettings.StartTimeFilterSamples = triggerSettingsFromExistingMap.StartTimeFilterSamples
                    LogUpdatedSetting(triggerSettingsFromExistingMap.TriggerSource,
                                      triggerSettingsFromExistingMap.TriggerLevel,
                                      "StartTimeFilterSamples",
                                      triggerSettingsFromExistingMap.StartTimeFilterSamples)
                End If

                If triggerSettingsFromExistingMap.StopTimeFilterSamples <> Integer.MinValue Then
                    updatedTriggerSettings.StopTimeFilterSamples = triggerSettingsFromExistingMap.StopTimeFilterSamples
                    LogUpdatedSetting(triggerSettingsFromExistingMap.TriggerSource,
                                      triggerSettingsFromExistingMap.TriggerLevel,
                                      "StopTimeFilterSamples",
                                      triggerSettingsFromExistingMap.StopTimeFilterSamples)
                End If

                If triggerSettingsFromExistingMap.InitialZeroInitBlockCount <> Integer.MinValue Then
                    updatedTriggerSettings.InitialZeroInitBlockCount = triggerSettingsFromExistingMap.InitialZeroInitBlockCount
                    LogUpdatedSetting(triggerSettingsFromExistingMap.TriggerSource,
                                      triggerSettingsFromExistingMap.TriggerLevel,
                                      "InitialZeroInitBlockCount",
                                      triggerSettingsFromExistingMap.InitialZeroInitBlockCount)
                End If

                If triggerSettingsFromExistingMap.SubsequentZeroInitBlockCount <> Integer.MinValue Then
                    updatedTriggerSettings.SubsequentZeroInitBlockCount =
                        triggerSettingsFromExistingMap.SubsequentZeroInitBlockCount
                    LogUpdatedSetting(triggerSettingsFromExistingMap.TriggerSource,
                                      triggerSettingsFromExistingMap.TriggerLevel,
                                      "SubsequentZeroInitBlockCount",
                                      triggerSettingsFromExistingMap.SubsequentZeroInitBlockCount)
                End If

                If triggerSettingsFromExistingMap.RealtimeUpdateBlockCount <> Integer.MinValue Then
                    updatedTriggerSettings.RealtimeUpdateBlockCount = triggerSettingsFromExistingMap.RealtimeUpdateBlockCount
                    LogUpdatedSetting(triggerSettingsFromExistingMap.TriggerSource,
                                      triggerSettingsFromExistingMap.TriggerLevel,
                                      "RealtimeUpdateBlockCount",
                                      triggerSettingsFromExistingMap.RealtimeUpdateBlockCount)
                End If


                ' Storing the edited value back under the same key keeps the map right whether
                ' GetTriggerSettings returned the stored object or a copy of it.
                target.UpdateTriggerSettings(triggerSettingsFromExistingMap.TriggerSource,
                                             triggerSettingsFromExistingMap.TriggerLevel,
                                             updatedTriggerSettings)
            End If
        Next

        Return target
    End Function

    ''' <summary>
    ''' Formats with the invariant culture, so a value such as 1.368 is logged with a period
    ''' whatever the machine's locale. Source and level appear as their ToString text, and the
    ''' generic setting lets both thresholds and counts be passed as they are.
    ''' </summary>
    Private Shared Sub LogUpdatedSetting(Of T)(source As AccuGold.Definitions.TriggerSource,
                                               [level] As AccuGold.Definitions.TriggerLevel,
                                               settingName As String,
                                               setting As T)

        Log.Info(
            String.Format(CultureInfo.InvariantCulture, "Using custom value for trigger setting '{0}' for sensor '{1}' on level '{2}': {3}",
                          settingName,
                          source,
                          [level],
                          setting))

    End Sub


End Class
