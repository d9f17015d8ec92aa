' Translates between Yukon key/value dictionaries and lists of YukonSetting, where each setting
' carries an identifier, its allowed choices and the selected value, and also maps one edited
' setting back into a one-entry Yukon dictionary. Inbound, both the settings dictionary and the
' descriptor dictionary are run through the measurement translator into item collections.
' Connected sensors are read from the descriptors' serial items and narrow the trigger-sensor
' choices. Each standard setting found in the settings is then matched to its factory choice
' table. Outbound, the chosen value is reversed to its raw form under a sensor-plus-item-type key.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Yukon.YukonClient.Contracts

Public Class YukonSettingsConverter
    Implements IYukonSettingsConverterToTalbeliaSettings

    ''' <summary>
    ''' Holds one shared ValueOfSensorType instance per sensor type. FilterConnectedSensors hands
    ''' out these same instances, so Contains checks on the connected-sensor list, such as the Multi
    ''' check in Convert, match them.
    ''' </summary>
    ReadOnly _supportedSensors As Dictionary(Of SensorType, ValueBase) = New Dictionary(Of SensorType, ValueBase) From {
            {Sensors.Multi, New ValueOfSensorType(Sensors.Multi)},
            {Sensors.DoseDiode, New ValueOfSensorType(Sensors.DoseDiode)},
            {Sensors.IonChamber, New ValueOfSensorType(Sensors.IonChamber)},
            {Sensors.DAPChamber, New ValueOfSensorType(Sensors.DAPChamber)},
            {Sensors.DLPChamber, New ValueOfSensorType(Sensors.DLPChamber)},
            {Sensors.mA, New ValueOfSensorType(Sensors.mA)},
            {Sensors.Light, New ValueOfSensorType(Sensors.Light)},
            {Sensors.DAPCheckPlus, New ValueOfSensorType(Sensors.DAPCheckPlus)},
            {Sensors.Dynalyzer, New ValueOfSensorType(Sensors.Dynalyzer)}
        }

    ''' <summary>
    ''' Choice table for the end-of-exposure delay, keyed by raw delay value. It is read both when
    ''' building the setting's choices and when reversing a choice in the single-setting Convert, so
    ''' replacing it changes both directions.
    ''' </summary>
    Public Property EndOfExposureDelaySettings As Dictionary(Of Double, ValueBase) = YukonSettingsFactory.StandardEndOfExposureDelayValues

    Public Function Convert(settings As YukonDataDictionary) As List(Of YukonSetting)
        ' Empty descriptors mean no serial items or "MsCalibrations" key are seen, so connected
        ' sensors come only from what that empty collection yields.
        Dim convertedSettings = Convert(settings, New YukonDataDictionary)
        ' The calibration id bypasses the measurement translation. Its setting is given an empty
        ' choice list, with the raw entry's ToString as the selected value.
        If settings.Any(Function(x) x.Key = "MsCalId") Then
            Dim calibrationId As New ValueOfString(settings("MsCalId").ToString())
            convertedSettings.Add(New YukonSetting(ItemTypes.CalibrationGuid, New List(Of ValueBase), calibrationId))
        End If


        Return convertedSettings
    End Function

    Public Function Convert(settings As YukonDataDictionary, descriptors As YukonDataDictionary) As List(Of YukonSetting)
        ' Each call builds a fresh SingleMeasurement, so the settings and descriptor collections
        ' are separate and never mix items.
        Dim settingsCollection = GetMeasurementItems(settings)
        Dim descriptorsCollection = GetMeasurementItems(descriptors)
        ' The result depends only on descriptors: the serial items present, plus the Multi sensor
        ' when "MsCalibrations" is present.
        Dim connectedSensors = FilterConnectedSensors(descriptorsCollection, descriptors)

        ' Trigger choices are the connected sensors that are also standard trigger sensors,
        ' ordered as in the standard list.
        Dim triggerSensors = MergeSensors(connectedSensors, YukonSettingsFactory.StandardTriggerSensorValues)

        Dim convertedSettings = New List(Of YukonSetting)
        ' Output order follows StandardSettings. An identifier that matches no branch below, or
        ' whose condition fails, produces no setting.
        For Each settingDefinition In YukonSettingsFactory.StandardSettings
            ' Identifiers are compared with Is, so a branch matches only the exact ItemTypes
            ' instance, not an equal copy.
            If settingDefinition.Identifier Is ItemTypes.TriggerSensor AndAlso
                IsSettingPresent(settingsCollection, ItemTypes.TriggerSensor) Then
                ' The selected value is chosen from the full standard trigger table, while the
                ' offered choices are only the connected ones. A saved sensor that is not
                ' connected can therefore be selected without being among the choices.
                Dim triggerSensor = GetSelectedValue(settingsCollection, YukonSettingsFactory.StandardTriggerSensorValues, settingDefinition.Identifier)
                convertedSettings.Add(New YukonSetting(settingDefinition.Identifier, triggerSensors, triggerSensor))
            ElseIf settingDefinition.Identifier Is ItemTypes.TriggerLevel AndAlso
                IsSettingPresent(settingsCollection, ItemTypes.TriggerLevel) Then
                Dim triggerLevel = GetSelectedValue(settingsCollection, YukonSettingsFactory.StandardTriggerLevelValues, settingDefinition.Identifier)
                convertedSettings.Add(New YukonSetting(settingDefinition.Identifier, YukonSettingsFactory.StandardTriggerLevelValues.Values.ToList(), triggerLevel))
            ElseIf settingDefinition.Identifier Is ItemTypes.EndOfExposureDelay AndAlso
                IsSettingPresent(settingsCollection, ItemTypes.EndOfExposureDelay) Then
                ' If the raw delay has no key in EndOfExposureDelaySettings, the selected value is
                ' Nothing while all table values are still offered. For example, a stored 2.0 with
                ' no 2.0 key gives Nothing.
                Dim eOEDelay = GetSelectedValue(settingsCollection, EndOfExposureDelaySettings, settingDefinition.Identifier)
                convertedSettings.Add(New YukonSetting(settingDefinition.Identifier, EndOfExposureDelaySettings.Values.ToList(), eOEDelay))
            ElseIf settingDefinition.Identifier Is ItemTypes.IsSlowRiseWaveModeEnabled AndAlso
                IsSettingPresent(settingsCollection, ItemTypes.IsSlowRiseWaveModeEnabled) Then
                Dim slow = GetSelectedValue(settingsCollection, YukonSettingsFactory.StandardICSlowRiseWaveModeEnabledValues, settingDefinition.Identifier)
                convertedSettings.Add(New YukonSetting(settingDefinition.Identifier, YukonSettingsFactory.StandardICSlowRiseWaveModeEnabledValues.Values.ToList(), slow))
            ElseIf settingDefinition.Identifier Is ItemTypes.PrePulseDetectionEnabled AndAlso
                connectedSensors.Contains(_supportedSensors(Sensors.Multi)) Then
                ' The table is indexed by presence rather than by the item's data: True when the
                ' item exists in the settings, False otherwise, whatever value it holds.
                Dim prePulse = YukonSettingsFactory.StandardAGMSPrePulseDetectionEnabledValues(IsSettingPresent(settingsCollection, ItemTypes.PrePulseDetectionEnabled))
                convertedSettings.Add(New YukonSetting(settingDefinition.Identifier, YukonSettingsFactory.StandardAGMSPrePulseDetectionEnabledValues.Values.ToList(), prePulse))
            ElseIf settingDefinition.Identifier Is ItemTypes.IsDAPModeEnabled AndAlso
                IsSettingPresent(settingsCollection, ItemTypes.IsDAPModeEnabled) Then
                Dim isDap = GetSelectedValue(settingsCollection, YukonSettingsFactory.StandardIsDapDlpEnabledValues, settingDefinition.Identifier)
                convertedSettings.Add(New YukonSetting(settingDefinition.Identifier, YukonSettingsFactory.StandardIsDapDlpEnabledValues.Values.ToList(), isDap))
            End If

        Next
        ' See if the messsge contains settings that are not defined in YukonSettingsFactory
        ConvertIfPresent(ItemTypes.MeasurementMode, settingsCollection, convertedSettings)

        ' These are a bit limited in what they acccept
        ConvertIfPresent(ItemTypes.MeasurementProfileFilePath, settingsCollection, convertedSettings)
        ' Each of these is added only when present, with a choice list holding just its current
        ' value.
        ConvertIfPresent(ItemTypes.LibraryProfileId, settingsCollection, convertedSettings)
        ConvertIfPresent(ItemTypes.RawReplayIsEnabled, settingsCollection, convertedSettings)
        ConvertIfPresent(ItemTypes.RawReanalyzeIsEnabled, settingsCollection, convertedSettings)
        ConvertIfPresent(ItemTypes.RawReplayFile, settingsCollection, convertedSettings)


        ' These have different relevant cases
        ConvertIfPresent(ItemTypes.ExtraAl, settingsCollection, convertedSettings, YukonSettingsFactory.StandardExtraAlValues)
        ConvertIfPresent(ItemTypes.NoPaddle, settingsCollection, convertedSettings, YukonSettingsFactory.StandardNoPaddleValues)
        ConvertIfPresent(ItemTypes.IsICEnabled, settingsCollection, convertedSettings, YukonSettingsFactory.StandardIsICEnabledValues)
        ConvertIfPresent(ItemTypes.IsDDEnabled, settingsCollection, convertedSettings, YukonSettingsFactory.StandardIsDDEnabledValues)
        ConvertIfPresent(ItemTypes.IsMAEnabled, settingsCollection, convertedSettings, YukonSettingsFactory.StandardIsMAEnabledValues)
        ' Read from the descriptors, not the settings, since it describes a device capability.
        ConvertIfPresent(ItemTypes.CanSetEndOfExposureDelay, descriptorsCollection, convertedSettings)

        Return convertedSettings
    End Function

    ''' <summary>
    ''' Used for free-form items. The setting's choice list holds only the current value, so there
    ''' is nothing else to pick from.
    ''' </summary>
    Private Shared Sub ConvertIfPresent(itemType As ItemType, settingsCollection As MeasurementItemCollection, convertedSettings As List(Of YukonSetting))
        If Not IsSettingPresent(settingsCollection, itemType) Then
            Return
        End If


        ' Only the first item of the type is used. Any further items with the same type, for
        ' example from several sensors, are ignored.
        Dim measurementItem = settingsCollection.Items(itemType).FirstOrDefault()
        Dim measurementValue = measurementItem.Result
        ' The identifier is taken from the item itself rather than from the itemType argument.
        convertedSettings.Add(New YukonSetting(measurementItem.IdentifierTriple.ItemType, New List(Of ValueBase) From {measurementValue}, measurementValue))
    End Sub

    ''' <summary>
    ''' Used for Boolean switches. The raw value is looked up in a True/False table, and all table
    ''' values become the choices.
    ''' </summary>
    Private Shared Sub ConvertIfPresent(itemType As ItemType, settingsCollection As MeasurementItemCollection,
        convertedSettings As List(Of YukonSetting), cases As Dictionary(Of Boolean, ValueBase))
        If Not IsSettingPresent(settingsCollection, itemType) Then
            Return
        End If


        Dim measurementItem = settingsCollection.Items(itemType).FirstOrDefault()
        ' A raw value that cannot be converted to Boolean makes CType throw. A Boolean with no
        ' entry in cases gives Nothing as the selected value.
        Dim measurementValue = GetSelectedValue(Of Boolean)(settingsCollection, cases, itemType)
        convertedSettings.Add(New YukonSetting(measurementItem.IdentifierTriple.ItemType, cases.Values.ToList(), measurementValue))
    End Sub

    ''' <summary>
    ''' Reverses one setting into a dictionary with one entry whose key joins a sensor key with the
    ''' item type key. Most items use the Digitizer sensor, while the calibration GUID and pre-pulse
    ''' detection use Multi. An identifier with no branch returns an empty dictionary.
    ''' </summary>
    Public Function Convert(identifier As ItemType, value As ValueBase) As YukonDataDictionary Implements IYukonSettingsConverterToTalbeliaSettings.Convert
        Dim ret = New YukonDataDictionary
        If identifier Is ItemTypes.MeasurementMode Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            ' DirectCast throws if the value is not of the expected ValueOf type. Each branch
            ' therefore requires the value kind that the inbound conversion produces for that
            ' item.
            Dim v As String = DirectCast(value, ValueOfString).Data
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.TriggerSensor Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            ' The raw value for the trigger sensor is the sensor's key string, not the display
            ' value.
            Dim v As String = SensorDictionary.Default.GetSensorKey(DirectCast(value, ValueOfSensorType).Data)
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.TriggerLevel Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            ' Reverse lookup by comparing Data. With no match, FirstOrDefault returns a default
            ' KeyValuePair, so the entry gets the key type's default instead of throwing.
            Dim v As String = YukonSettingsFactory.StandardTriggerLevelValues.FirstOrDefault(Function(x) x.Value.Data.Equals(value.Data)).Key
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.EndOfExposureDelay Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            ' With no matching delay, the default pair's Key gives 0.0, and that value is written.
            Dim v As Double = EndOfExposureDelaySettings.FirstOrDefault(Function(x) x.Value.Data.Equals(value.Data)).Key
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.IsSlowRiseWaveModeEnabled Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            ' A value not found in the table falls back to False through the default pair.
            Dim v As Boolean = YukonSettingsFactory.StandardICSlowRiseWaveModeEnabledValues.FirstOrDefault(Function(x) x.Value.Data.Equals(value.Data)).Key
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.CalibrationGuid Then
            ' Keyed under the Multi sensor, matching the calibration data that comes from the
            ' Multi descriptors.
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Multi) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            Dim v As String = DirectCast(value, ValueOfString).Data

            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.PrePulseDetectionEnabled Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Multi) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            Dim v As Boolean = YukonSettingsFactory.StandardAGMSPrePulseDetectionEnabledValues.FirstOrDefault(Function(x) x.Value.Data.Equals(value.Data)).Key
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.MeasurementProfileFilePath Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            Dim v As String = DirectCast(value, ValueOfString).Data
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.LibraryProfileId Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            Dim v As String = DirectCast(value, ValueOfString).Data

            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.RawReplayFile Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            Dim v As String = DirectCast(value, ValueOfString).Data
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.RawReplayIsEnabled Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            Dim v As Boolean = DirectCast(value, ValueOfBoolean).Data
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.RawReanalyzeIsEnabled Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)

            Dim v As Boolean = DirectCast(value, ValueOfBoolean).Data
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.IsDAPModeEnabled Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            Dim v As Boolean = DirectCast(value, ValueOfBoolean).Data
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.UseDapAsIcForQuickStart Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            Dim v As Boolean = DirectCast(value, ValueOfBoolean).Data
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.UseDlpAsIcForQuickStart Then
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            Dim v As Boolean = DirectCast(value, ValueOfBoolean).Data
            ret.Add(key, v)
        ElseIf identifier Is ItemTypes.IsICEnabled OrElse identifier Is ItemTypes.IsDDEnabled OrElse identifier Is ItemTypes.IsMAEnabled OrElse
                identifier Is ItemTypes.NoPaddle OrElse identifier Is ItemTypes.ExtraAl Then
            ' These five switches share one encoding, a plain Boolean under a Digitizer key. They
            ' do not go through their True/False case tables on the way back.
            Dim key As String = SensorDictionary.Default.GetSensorKey(Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
            Dim v As Boolean = DirectCast(value, ValueOfBoolean).Data
            ret.Add(key, v)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Reads the first item of the identifier, converts its raw Data to the table's key type T and
    ''' returns the matching choice. FirstOrDefault returning Nothing would fail on .Result, so
    ''' callers check presence first.
    ''' </summary>
    Private Shared Function GetSelectedValue(Of T)(settingsCollection As MeasurementItemCollection, standardSettings As Dictionary(Of T, ValueBase), identifier As ItemType) As ValueBase
        Dim selectedKey = CType(settingsCollection.Items(identifier).FirstOrDefault().Result.Data, T)
        Dim selectedValue As ValueBase
        ' A missing key gives Nothing rather than an exception, so an unknown stored value yields
        ' a setting with no selection.
        If (standardSettings.ContainsKey(selectedKey)) Then
            selectedValue = standardSettings(selectedKey)
        Else
            selectedValue = Nothing
        End If
        Return selectedValue
    End Function

    Private Shared Function IsSettingPresent(collection As MeasurementItemCollection, item As ItemType) As Boolean
        ' Presence is decided by item type alone. A present item whose value is empty still
        ' counts.
        Return collection.ItemTypes.Contains(item)
    End Function

    ''' <summary>
    ''' Keeps the standard list's order and includes only connected sensors. A sensor connected
    ''' twice appears twice, and a connected sensor not in the standard list is dropped.
    ''' </summary>
    Private Shared Function MergeSensors(connectedSensors As List(Of ValueBase), standardSensors As Dictionary(Of SensorType, ValueBase)) As List(Of ValueBase)
        Dim mergedSensors As New List(Of ValueBase)
        For Each standardSensor In standardSensors.Values
            For Each connectedSensor In connectedSensors
                ' Is compares the Data objects by reference, so a match needs the same sensor-type
                ' instance in both lists.
                If standardSensor.Data Is connectedSensor.Data Then
                    mergedSensors.Add(connectedSensor)
                End If
            Next
        Next
        Return mergedSensors
    End Function

    Private Shared Function GetMeasurementItems(yukonData As YukonDataDictionary) As MeasurementItemCollection
        Dim dataConverter = New YukonDataToRawResultsConverter
        Dim singleMeasurement = New SingleMeasurement
        ' Cleared so the returned collection holds only what the translator adds from this
        ' dictionary.
        singleMeasurement.MeasurementItemCollection.Clear()
        Dim measurementResultTranslator = New MeasurementResultTranslator(singleMeasurement)
        measurementResultTranslator.UpdateResults(dataConverter.Convert(yukonData))

        Return singleMeasurement.MeasurementItemCollection
    End Function

    Private Function FilterConnectedSensors(measurementItems As MeasurementItemCollection, descriptors As YukonDataDictionary) As List(Of ValueBase)
        Dim sensorList = New List(Of ValueBase)
        ' Adds one entry per serial item of a supported sensor type. A serial for an unsupported
        ' type is skipped.
        For Each item In measurementItems.Items(ItemTypes.Serial)
            If _supportedSensors.ContainsKey(item.IdentifierTriple.SensorType) Then
                sensorList.Add(_supportedSensors(item.IdentifierTriple.SensorType))
            End If
        Next

        ' The Multi sensor counts as connected when calibration descriptors exist even without a
        ' serial item. The Contains check keeps it from being added twice.
        If descriptors.ContainsKey("MsCalibrations") AndAlso
                Not sensorList.Contains(_supportedSensors(Sensors.Multi)) Then
            sensorList.Add(_supportedSensors(Sensors.Multi))
        End If
        Return sensorList
    End Function
End Class
