' Translates between the settings and descriptors a Klondike device reports and KlondikeSetting
' objects, and back into single-entry dictionaries for sending changes. The first Convert turns
' both dictionaries into measurement items and works out which supported sensors are connected. It
' then walks the factory's standard settings, keeping each one the device reports and pairing its
' allowed values with the current selection. The second Convert maps one edited value back to its
' device key and raw value by looking it up in the same value tables. Both directions therefore
' depend on sharing those tables, including EndOfExposureDelaySettings.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Astatine.Klondike
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Klondike

    Public Class KlondikeSettingsConverter

#Region "Members"

        ''' <summary>
        ''' Holds one shared ValueOfSensorType per supported sensor. The same instance is handed out
        ''' each time, so the Contains checks in Convert and FilterConnectedSensors find it. Sensor
        ''' types not listed here are ignored.
        ''' </summary>
        Private ReadOnly _supportedSensors As Dictionary(Of SensorType, ValueBase) =
            New Dictionary(Of SensorType, ValueBase) From {
                {Sensors.Multi, New ValueOfSensorType(Sensors.Multi)},
                {Sensors.DoseDiode, New ValueOfSensorType(Sensors.DoseDiode)},
                {Sensors.IonChamber, New ValueOfSensorType(Sensors.IonChamber)},
                {Sensors.DAPChamber, New ValueOfSensorType(Sensors.DAPChamber)},
                {Sensors.mA, New ValueOfSensorType(Sensors.mA)},
                {Sensors.Light, New ValueOfSensorType(Sensors.Light)},
                {Sensors.DAPCheckPlus, New ValueOfSensorType(Sensors.DAPCheckPlus)}
            }

#End Region

#Region "Constructor"

        Public Sub New()
            ' Defaults to the factory's standard delays. Replacing this dictionary changes both
            ' the options offered and the reverse lookup in the second Convert.
            EndOfExposureDelaySettings = KlondikeSettingsFactory.StandardEndOfExposureDelayValues
        End Sub

#End Region

#Region "Properties"

        Public Property EndOfExposureDelaySettings As Dictionary(Of Double, ValueBase)

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Returns settings in the order of KlondikeSettingsFactory.StandardSettings, with the
        ''' measurement profile path, if present, appended last.
        ''' </summary>
        Public Function Convert(settings As KlondikeDataDictionary, descriptors As KlondikeDataDictionary) As List(Of KlondikeSetting)
            Dim _settingsMeasurementItems As MeasurementItemCollection = GetMeasurementItems(settings)
            Dim _descriptionMeasurementItems As MeasurementItemCollection = GetMeasurementItems(descriptors)

            ' Trigger sensor options are the configured sensors that also appear among the
            ' standard trigger sensors, kept in the standard order.
            Dim _configuredSensors As List(Of ValueBase) = FilterConnectedSensors(_descriptionMeasurementItems, descriptors)
            Dim _connectedTriggerSensors As List(Of ValueBase) = MergeSensors(_configuredSensors, KlondikeSettingsFactory.StandardTriggerSensorValues)

            Dim _convertedSettings As List(Of KlondikeSetting) = New List(Of KlondikeSetting)()

            ' A standard setting is emitted only when its branch condition holds; identifiers that
            ' no branch handles are dropped. Identifiers are compared with Is, so they must be the
            ' same ItemType instances as those in ItemTypes.
            For Each _setting As KlondikeSetting In KlondikeSettingsFactory.StandardSettings
                If _setting.Identifier Is ItemTypes.TriggerSensor AndAlso IsSettingPresent(_settingsMeasurementItems, ItemTypes.TriggerSensor) Then
                    ' The selected value is Nothing if the reported sensor is not a key of the
                    ' standard trigger sensor values.
                    Dim _selectedTriggerValue As ValueBase = GetSelectedValue(_settingsMeasurementItems, KlondikeSettingsFactory.StandardTriggerSensorValues, _setting.Identifier)
                    _convertedSettings.Add(New KlondikeSetting(_setting.Identifier, _connectedTriggerSensors, _selectedTriggerValue))
                ElseIf _setting.Identifier Is ItemTypes.TriggerLevel AndAlso IsSettingPresent(_settingsMeasurementItems, ItemTypes.TriggerLevel) Then
                    Dim _selectedTriggerLevel As ValueBase = GetSelectedValue(_settingsMeasurementItems, KlondikeSettingsFactory.StandardTriggerLevelValues, _setting.Identifier)
                    _convertedSettings.Add(New KlondikeSetting(_setting.Identifier, KlondikeSettingsFactory.StandardTriggerLevelValues.Values.ToList(), _selectedTriggerLevel))
                ElseIf _setting.Identifier Is ItemTypes.EndOfExposureDelay AndAlso IsSettingPresent(_settingsMeasurementItems, ItemTypes.EndOfExposureDelay) Then
                    Dim _selectedEndOfExposureDelay As ValueBase = GetSelectedValue(_settingsMeasurementItems, EndOfExposureDelaySettings, _setting.Identifier)
                    _convertedSettings.Add(New KlondikeSetting(_setting.Identifier, EndOfExposureDelaySettings.Values.ToList(), _selectedEndOfExposureDelay))
                ElseIf _setting.Identifier Is ItemTypes.IsWaveModeEnabled AndAlso IsSettingPresent(_settingsMeasurementItems, ItemTypes.IsWaveModeEnabled) Then
                    Dim _selectedICWaveModeEnabled As ValueBase = GetSelectedValue(_settingsMeasurementItems, KlondikeSettingsFactory.StandardICWaveModeEnabledValues, _setting.Identifier)
                    _convertedSettings.Add(New KlondikeSetting(_setting.Identifier, KlondikeSettingsFactory.StandardICWaveModeEnabledValues.Values.ToList(), _selectedICWaveModeEnabled))
                ElseIf _setting.Identifier Is ItemTypes.PrePulseDetectionEnabled AndAlso _configuredSensors.Contains(_supportedSensors(Sensors.Multi)) Then
                    Dim _selectedPrePulsePositive As ValueBase = KlondikeSettingsFactory.StandardAGMSPrePulseDetectionEnabledValues(IsSettingPresent(_settingsMeasurementItems, ItemTypes.PrePulseDetectionEnabled))
                    _convertedSettings.Add(New KlondikeSetting(_setting.Identifier, KlondikeSettingsFactory.StandardAGMSPrePulseDetectionEnabledValues.Values.ToList(), _selectedPrePulsePositive))
                End If
            Next

            ' The profile path has no standard value table, so the reported value becomes both the
            ' single option and the selection.
            If IsSettingPresent(_settingsMeasurementItems, ItemTypes.MeasurementProfileFilePath) Then
                Dim _measurementProfileFilePathItem As MeasurementItem = _settingsMeasurementItems.Items(ItemTypes.MeasurementProfileFilePath).FirstOrDefault
                Dim _measurementProfileFilePathValue As ValueBase = _measurementProfileFilePathItem.Result

                _convertedSettings.Add(New KlondikeSetting(_measurementProfileFilePathItem.IdentifierTriple.ItemType, New List(Of ValueBase)({_measurementProfileFilePathValue}), _measurementProfileFilePathValue))
            End If

            Return _convertedSettings
        End Function

        ''' <summary>
        ''' Builds a one-entry dictionary whose key is a sensor prefix joined to the item type key,
        ''' holding the raw value the device expects. An identifier not listed below returns an
        ''' empty dictionary.
        ''' </summary>
        Public Function Convert(identifier As ItemType, value As ValueBase) As KlondikeDataDictionary
            Dim _result As KlondikeDataDictionary = New KlondikeDataDictionary()

            If identifier Is ItemTypes.TriggerSensor Then
                Dim _idKey As String = SensorDictionary.Default.GetSensorKey(Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
                ' The value must be a ValueOfSensorType; its sensor is sent as that sensor's key.
                Dim _dataValue As String = SensorDictionary.Default.GetSensorKey(CType(value, ValueOfSensorType).Data)
                _result.Add(_idKey, _dataValue)
            ElseIf identifier Is ItemTypes.TriggerLevel Then
                Dim _idKey As String = SensorDictionary.Default.GetSensorKey(Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
                ' Reverse lookup: the first table entry whose value Data equals the given Data
                ' supplies the key. With no match, FirstOrDefault yields a default pair, so the
                ' key is Nothing here, 0 for the delay and False for the Boolean settings.
                Dim _dataValue As String = KlondikeSettingsFactory _
                    .StandardTriggerLevelValues _
                    .FirstOrDefault(Function(x) x.Value.Data.Equals(value.Data)) _
                    .Key
                _result.Add(_idKey, _dataValue)
            ElseIf identifier Is ItemTypes.EndOfExposureDelay Then
                Dim _idKey As String = SensorDictionary.Default.GetSensorKey(Sensors.Digitizer) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
                Dim _dataValue As Double = EndOfExposureDelaySettings _
                    .FirstOrDefault(Function(x) x.Value.Data.Equals(value.Data)) _
                    .Key
                _result.Add(_idKey, _dataValue)
            ElseIf identifier Is ItemTypes.IsWaveModeEnabled Then
                ' Wave mode is keyed under the ion chamber sensor. Trigger settings use the
                ' digitizer, and calibration and pre-pulse settings use the multi sensor.
                Dim _idKey As String = SensorDictionary.Default.GetSensorKey(Sensors.IonChamber) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
                Dim _dataValue As Boolean = KlondikeSettingsFactory _
                    .StandardICWaveModeEnabledValues _
                    .FirstOrDefault(Function(x) x.Value.Data.Equals(value.Data)) _
                    .Key
                _result.Add(_idKey, _dataValue)
            ElseIf identifier Is ItemTypes.CalibrationGuid Then
                Dim _idKey As String = SensorDictionary.Default.GetSensorKey(Sensors.Multi) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
                Dim _dataValue As String = DirectCast(value, ValueOfString).Data
                _result.Add(_idKey, _dataValue)
            ElseIf identifier Is ItemTypes.PrePulseDetectionEnabled Then
                Dim _idKey As String = SensorDictionary.Default.GetSensorKey(Sensors.Multi) & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
                Dim _dataValue As Boolean = KlondikeSettingsFactory _
                    .StandardAGMSPrePulseDetectionEnabledValues _
                    .FirstOrDefault(Function(x) x.Value.Data.Equals(value.Data)) _
                    .Key
                _result.Add(_idKey, _dataValue)
            ElseIf identifier Is ItemTypes.MeasurementProfileFilePath Then
                ' The profile path uses the fixed Sys prefix instead of a sensor key.
                Dim _idKey As String = "Sys" & TypeAndUnitDictionary.Default.GetItemTypeKey(identifier)
                Dim _dataValue As String = DirectCast(value, ValueOfString).Data
                _result.Add(_idKey, _dataValue)
            End If

            Return _result
        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Reads the Data of the first item of the given type, casts it to the table's key type and
        ''' returns the matching standard value. It returns Nothing if the table has no such key.
        ''' Callers check IsSettingPresent first, because FirstOrDefault would otherwise yield
        ''' Nothing.
        ''' </summary>
        Private Shared Function GetSelectedValue(Of T)(settingsCollection As MeasurementItemCollection, standardSettings As Dictionary(Of T, ValueBase), identifier As ItemType) As ValueBase
            Dim _measurementItemResult As T = CType(settingsCollection.Items(identifier).FirstOrDefault().Result.Data, T)

            If standardSettings.ContainsKey(_measurementItemResult) Then
                Return standardSettings(_measurementItemResult)
            Else
                Return Nothing
            End If
        End Function

        Private Shared Function IsSettingPresent(collection As MeasurementItemCollection, item As ItemType) As Boolean
            Return collection.ItemTypes.Contains(item)
        End Function

        ''' <summary>
        ''' Keeps each connected sensor whose Data is the very same object (Is) as a standard
        ''' sensor's Data, ordered by the standard dictionary. A sensor listed twice in the
        ''' connected list is kept twice.
        ''' </summary>
        Private Shared Function MergeSensors(connectedSensors As List(Of ValueBase), standardSensors As Dictionary(Of SensorType, ValueBase)) As List(Of ValueBase)
            Dim _MergedSensors As List(Of ValueBase) = New List(Of ValueBase)()

            For Each _sensor As ValueBase In standardSensors.Values
                For Each _item As ValueBase In connectedSensors
                    If _sensor.Data Is _item.Data Then
                        _MergedSensors.Add(_item)
                    End If
                Next
            Next

            Return _MergedSensors
        End Function

        ''' <summary>
        ''' Performs the same translation as in KlondikeDeviceInfosConverter: raw results are
        ''' written into a fresh, cleared SingleMeasurement, and its collection is returned.
        ''' </summary>
        Private Shared Function GetMeasurementItems(klondikeData As KlondikeDataDictionary) As MeasurementItemCollection
            Dim _converter As KlondikeDataToRawResultsConverter = New KlondikeDataToRawResultsConverter()
            Dim _measurement As SingleMeasurement = New SingleMeasurement()

            _measurement.MeasurementItemCollection.Clear()
            Dim _translator = New MeasurementResultTranslator(_measurement)
            _translator.UpdateResults(_converter.Convert(klondikeData))
            Return _measurement.MeasurementItemCollection
        End Function

        ''' <summary>
        ''' Each Serial item marks a connected sensor, whose sensor type is looked up among the
        ''' supported sensors; repeated serial items for one type add that sensor again. The multi
        ''' sensor is added when calibrations are described, even without a serial item.
        ''' </summary>
        Private Function FilterConnectedSensors(measurementItems As MeasurementItemCollection, descriptors As KlondikeDataDictionary) As List(Of ValueBase)
            Dim _connectedSensors As List(Of ValueBase) = New List(Of ValueBase)()

            For Each _sensorItem As MeasurementItem In measurementItems.Items(ItemTypes.Serial)
                If _supportedSensors.ContainsKey(_sensorItem.IdentifierTriple.SensorType) Then
                    _connectedSensors.Add(_supportedSensors(_sensorItem.IdentifierTriple.SensorType))
                End If
            Next

            If descriptors.ContainsKey("MsCalibrations") AndAlso Not _connectedSensors.Contains(_supportedSensors(Sensors.Multi)) Then
                _connectedSensors.Add(_supportedSensors(Sensors.Multi))
            End If

            Return _connectedSensors
        End Function

#End Region

    End Class
End Namespace
