Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

''' <summary>
''' Each list or dictionary is built on first access and then cached. Every caller gets the same
''' shared instance, so a change made through one reference is seen by all later callers.
''' </summary>
Public NotInheritable Class YukonSettingsFactory
    ''' <summary>
    ''' Cache fields for the lazily built option dictionaries and lists. Each one stays Nothing
    ''' until its property getter first runs, and the getter then stores the built object here, so
    ''' later Is Nothing checks are false. Only the getters in this class assign them. Clearing one
    ''' would make the next access build new value objects, different from the ones earlier callers
    ''' already hold.
    ''' </summary>
    Private Shared _standardTriggerSensorValues As Dictionary(Of SensorType, Obdedex.MeasurementFramework.Values.ValueBase)
    Private Shared _standardTriggerLevelValues As Dictionary(Of String, Obdedex.MeasurementFramework.Values.ValueBase)
    ''' <summary>
    ''' Double keys are matched exactly. A caller must pass the same literal, such as 0.2, to find
    ''' an entry, and a computed value that differs in its last bit will not match.
    ''' </summary>
    Private Shared _standardEndOfExposureDelayValues As Dictionary(Of Double, Obdedex.MeasurementFramework.Values.ValueBase)
    Private Shared _legacyEndOfExposureDelayValues As Dictionary(Of Double, Obdedex.MeasurementFramework.Values.ValueBase)
    ''' <summary>
    ''' Each Boolean-keyed dictionary declared here and in the fields below holds exactly the keys
    ''' True and False. Each key maps to its own ValueOfBoolean, so no value object is shared
    ''' between two dictionaries.
    ''' </summary>
    Private Shared _standardDynamicStopTriggerEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
    Private Shared _standardICSlowRiseWaveModeEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
    Private Shared _standardICWaveModeEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
    Private Shared _standardIsDapDlpEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
    Private Shared _standardAGMSPrePulseDetectionEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
    Private Shared _standardFullResolutionWaveAutoDownloadEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
    ''' <summary>
    ''' This holds a single value rather than a dictionary, because the profile path setting offers
    ''' only this one option.
    ''' </summary>
    Private Shared _standardMeasurementProfileFilePathDefaultValue As Obdedex.MeasurementFramework.Values.ValueOfString
    ''' <summary>
    ''' These lists are built from the dictionaries' Values at first access. They copy references at
    ''' that moment, so entries added to a dictionary later do not appear in a list that is already
    ''' cached.
    ''' </summary>
    Private Shared _standardSettings As List(Of YukonSetting)
    Private Shared _standardSettingsMenuEntries As List(Of YukonSetting)
    Private Shared _standardCalibrationsMenuEntries As List(Of YukonCalibration)
    Private Shared _standardNoPaddleValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
    Private Shared _standardExtraAlValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
    Private Shared _standardIsICEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
    Private Shared _standardIsDDEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
    Private Shared _standardIsMAEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)



    ''' <summary>
    ''' These default pairs are placed into the value dictionaries as the same objects. A menu
    ''' entry's selected default is therefore one of its listed values, not an equal copy. Field
    ''' initializers run before any property getter can read them.
    ''' </summary>
    Private Shared _standardTriggerLevelDefaultValue As New KeyValuePair(Of String, Obdedex.MeasurementFramework.Values.ValueBase)("Standard", New Obdedex.MeasurementFramework.Values.ValueOfString(My.Resources.DeviceStrings.KlondikeSettings_TriggerLevel_Standard))
    ''' <summary>
    ''' Multi is used both as the key and as the wrapped sensor. StandardTriggerSensorValues inserts
    ''' this exact pair first, and StandardSettingsMenuEntries selects its Value, so the selected
    ''' default is the same object as the first option.
    ''' </summary>
    Private Shared _standardTriggerSourceDefaultValue As New KeyValuePair(Of SensorType, Obdedex.MeasurementFramework.Values.ValueBase)(Sensors.Multi, New Obdedex.MeasurementFramework.Values.ValueOfSensorType(Sensors.Multi))
    ''' <summary>
    ''' The key 1 and the wrapped 1 carry the same number. The key is used for lookups, and the
    ''' ValueOfDouble carries the Second unit for display.
    ''' </summary>
    Private Shared _standardEndOfExposureDelayDefaultValue As New KeyValuePair(Of Double, Obdedex.MeasurementFramework.Values.ValueBase)(1, New Obdedex.MeasurementFramework.Values.ValueOfDouble(1, 1, Obdedex.MeasurementFramework.Units.StandardUnits.Second))

    ''' <summary>
    ''' The keys Low, Standard and High are fixed identifiers. The displayed text comes from
    ''' DeviceStrings resources, so changing a resource string does not change the key.
    ''' </summary>
    Public Shared ReadOnly Property StandardTriggerLevelValues As Dictionary(Of String, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            ' The cache is checked before building, so the dictionary and its ValueOfString
            ' objects are created once. Every later call returns those same objects.
            If _standardTriggerLevelValues Is Nothing Then
                ' The collection initializer calls Add for each pair. A repeated key, such as a
                ' second "Low", would throw ArgumentException on first access before the
                ' assignment runs, so the field would stay Nothing and the next access would try
                ' again.
                _standardTriggerLevelValues = New Dictionary(Of String, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {"Low", New Obdedex.MeasurementFramework.Values.ValueOfString(My.Resources.DeviceStrings.KlondikeSettings_TriggerLevel_Low)},
                    {_standardTriggerLevelDefaultValue.Key, _standardTriggerLevelDefaultValue.Value},
                    {"High", New Obdedex.MeasurementFramework.Values.ValueOfString(My.Resources.DeviceStrings.KlondikeSettings_TriggerLevel_High)}
                }
            End If

            ' This returns the live dictionary. If a caller edits it before StandardSettings or
            ' StandardSettingsMenuEntries is first read, those lists include the edit. An edit
            ' made afterwards is not reflected in them.
            Return _standardTriggerLevelValues
        End Get
    End Property

    ''' <summary>
    ''' Multi is the default and is added first. The other sensors follow in the order they are
    ''' offered.
    ''' </summary>
    Public Shared ReadOnly Property StandardTriggerSensorValues As Dictionary(Of SensorType, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            ' The insertion order Multi, DoseDiode, IonChamber, mA, DAPCheckPlus is the order in
            ' which Values.ToList lists the options. The default Multi therefore sits at index 0.
            If _standardTriggerSensorValues Is Nothing Then
                _standardTriggerSensorValues = New Dictionary(Of SensorType, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {_standardTriggerSourceDefaultValue.Key, _standardTriggerSourceDefaultValue.Value},
                    {Sensors.DoseDiode, New Obdedex.MeasurementFramework.Values.ValueOfSensorType(Sensors.DoseDiode)},
                    {Sensors.IonChamber, New Obdedex.MeasurementFramework.Values.ValueOfSensorType(Sensors.IonChamber)},
                    {Sensors.mA, New Obdedex.MeasurementFramework.Values.ValueOfSensorType(Sensors.mA)},
                    {Sensors.DAPCheckPlus, New Obdedex.MeasurementFramework.Values.ValueOfSensorType(Sensors.DAPCheckPlus)}
                }
            End If

            Return _standardTriggerSensorValues
        End Get
    End Property

    ''' <summary>
    ''' Example: Item(1) returns the very object held in
    ''' _standardEndOfExposureDelayDefaultValue.Value. Item(2) throws KeyNotFoundException, because
    ''' the only keys are 0.2, 1, 3, 5 and 8.
    ''' </summary>
    Public Shared ReadOnly Property StandardEndOfExposureDelayValues As Dictionary(Of Double, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            ' The first call builds the five entries. Every later call returns the cached
            ' dictionary.
            If _standardEndOfExposureDelayValues Is Nothing Then
                ' Keys are the delays as numbers. The 0.2 choice is displayed as the text "Min"
                ' rather than as a seconds value, while 1, 3, 5 and 8 carry the Second unit.
                _standardEndOfExposureDelayValues = New Dictionary(Of Double, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {0.2, New Obdedex.MeasurementFramework.Values.ValueOfString("Min")},
                    {_standardEndOfExposureDelayDefaultValue.Key, _standardEndOfExposureDelayDefaultValue.Value},
                    {3, New Obdedex.MeasurementFramework.Values.ValueOfDouble(3, 1, Obdedex.MeasurementFramework.Units.StandardUnits.Second)},
                    {5, New Obdedex.MeasurementFramework.Values.ValueOfDouble(5, 1, Obdedex.MeasurementFramework.Units.StandardUnits.Second)},
                    {8, New Obdedex.MeasurementFramework.Values.ValueOfDouble(8, 1, Obdedex.MeasurementFramework.Units.StandardUnits.Second)}
                }
            End If

            Return _standardEndOfExposureDelayValues
        End Get
    End Property

    ''' <summary>
    ''' Neither settings list in this class draws on this dictionary. Looking up 0.2 here throws
    ''' KeyNotFoundException, while the same key succeeds in StandardEndOfExposureDelayValues.
    ''' </summary>
    Public Shared ReadOnly Property LegacyEndOfExposureDelayValues As Dictionary(Of Double, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            If _legacyEndOfExposureDelayValues Is Nothing Then
                ' Unlike the standard list, this has no 0.2 "Min" choice, so the lowest legacy
                ' delay is 1 second. Its 1-second value is a separate object, not the standard
                ' default instance held in _standardEndOfExposureDelayDefaultValue.
                _legacyEndOfExposureDelayValues = New Dictionary(Of Double, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {1, New Obdedex.MeasurementFramework.Values.ValueOfDouble(1, 1, Obdedex.MeasurementFramework.Units.StandardUnits.Second)},
                    {3, New Obdedex.MeasurementFramework.Values.ValueOfDouble(3, 1, Obdedex.MeasurementFramework.Units.StandardUnits.Second)},
                    {5, New Obdedex.MeasurementFramework.Values.ValueOfDouble(5, 1, Obdedex.MeasurementFramework.Units.StandardUnits.Second)},
                    {8, New Obdedex.MeasurementFramework.Values.ValueOfDouble(8, 1, Obdedex.MeasurementFramework.Units.StandardUnits.Second)}
                }
            End If

            Return _legacyEndOfExposureDelayValues
        End Get
    End Property


    ''' <summary>
    ''' True is added before False. StandardSettingsMenuEntries picks the last entry as the default
    ''' for dictionaries built this way.
    ''' </summary>
    Public Shared ReadOnly Property StandardDynamicStopTriggerEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            ' True is added first and False second. With only these two Adds and no removals, the
            ' framework's Dictionary enumerates in that order, so Enumerable.Last yields the False
            ' pair.
            If _standardDynamicStopTriggerEnabledValues Is Nothing Then
                _standardDynamicStopTriggerEnabledValues = New Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {True, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(True)},
                    {False, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(False)}
                }
            End If

            Return _standardDynamicStopTriggerEnabledValues
        End Get
    End Property

    ''' <summary>
    ''' StandardSettingsMenuEntries uses these objects for its IsSlowRiseWaveModeEnabled entry.
    ''' StandardSettings uses the separate dictionary below for the same item type, so the two lists
    ''' hold different ValueOfBoolean instances for it.
    ''' </summary>
    Public Shared ReadOnly Property StandardICWaveModeEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            If _standardICWaveModeEnabledValues Is Nothing Then
                _standardICWaveModeEnabledValues = New Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {True, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(True)},
                    {False, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(False)}
                }
            End If

            Return _standardICWaveModeEnabledValues
        End Get
    End Property

    ''' <summary>
    ''' Only StandardSettings reads this dictionary, under IsSlowRiseWaveModeEnabled, and it passes
    ''' no selected value.
    ''' </summary>
    Public Shared ReadOnly Property StandardICSlowRiseWaveModeEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            If _standardICSlowRiseWaveModeEnabledValues Is Nothing Then
                _standardICSlowRiseWaveModeEnabledValues = New Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {True, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(True)},
                    {False, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(False)}
                }
            End If

            Return _standardICSlowRiseWaveModeEnabledValues
        End Get
    End Property

    ''' <summary>
    ''' Both StandardSettings and StandardSettingsMenuEntries use this dictionary under
    ''' IsDAPModeEnabled. Their option lists are different List objects that hold the same two value
    ''' instances.
    ''' </summary>
    Public Shared ReadOnly Property StandardIsDapDlpEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            If _standardIsDapDlpEnabledValues Is Nothing Then
                _standardIsDapDlpEnabledValues = New Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {True, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(True)},
                    {False, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(False)}
                }
            End If

            Return _standardIsDapDlpEnabledValues
        End Get
    End Property

    ''' <summary>
    ''' Only StandardSettings reads this dictionary, for PrePulseDetectionEnabled, so no default is
    ''' selected from it in this class.
    ''' </summary>
    Public Shared ReadOnly Property StandardAGMSPrePulseDetectionEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            If _standardAGMSPrePulseDetectionEnabledValues Is Nothing Then
                _standardAGMSPrePulseDetectionEnabledValues = New Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {True, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(True)},
                    {False, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(False)}
                }
            End If

            Return _standardAGMSPrePulseDetectionEnabledValues
        End Get
    End Property


    ''' <summary>
    ''' Only GetFullResolutionWaveAutoDownloadEnabledSetting reads this dictionary. Neither cached
    ''' settings list includes this item.
    ''' </summary>
    Public Shared ReadOnly Property StandardFullResolutionWaveAutoDownloadEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            If _standardFullResolutionWaveAutoDownloadEnabledValues Is Nothing Then
                _standardFullResolutionWaveAutoDownloadEnabledValues = New Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {True, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(True)},
                    {False, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(False)}
                }
            End If

            Return _standardFullResolutionWaveAutoDownloadEnabledValues
        End Get
    End Property

    ''' <summary>
    ''' Built once from the resource string; later calls return the same instance.
    ''' </summary>
    Public Shared ReadOnly Property StandardMeasurementProfileFilePathDefaultValue As Obdedex.MeasurementFramework.Values.ValueOfString
        Get
            ' The resource string is read only once, at first access. A later change to the
            ' resource in memory would not alter the cached value.
            If _standardMeasurementProfileFilePathDefaultValue Is Nothing Then

                _standardMeasurementProfileFilePathDefaultValue = New Obdedex.MeasurementFramework.Values.ValueOfString(My.Resources.DeviceStrings.StandardMeasurementProfileFilePathDefaultValue)

            End If

            Return _standardMeasurementProfileFilePathDefaultValue
        End Get
    End Property


    ''' <summary>
    ''' Private constructor on a NotInheritable class; all members are Shared and no instance is
    ''' ever created.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' This builds a new YukonSetting and a new option list on every call, and neither is cached.
    ''' The two ValueOfBoolean objects inside are the shared ones. For example, passing False
    ''' selects the same instance that appears second in the list.
    ''' </summary>
    Public Shared Function GetFullResolutionWaveAutoDownloadEnabledSetting(selectedValue As Boolean) As YukonSetting
        ' Both Boolean keys are always present, so Item cannot fail for any selectedValue.
        Return New YukonSetting(
            ItemTypes.FullResolutionWaveAutoDownloadEnabled,
            StandardFullResolutionWaveAutoDownloadEnabledValues.Values.ToList(),
            StandardFullResolutionWaveAutoDownloadEnabledValues.Item(selectedValue)
        )
    End Function

    ''' <summary>
    ''' Each call makes a new setting and a new one-element list. Both hold the single cached
    ''' ValueOfString instance.
    ''' </summary>
    Public Shared Function GetMeasurementProfileFilePathDefaultSetting() As YukonSetting
        ' The default path is both the only option and the selected value, so this setting offers
        ' no other choice.
        Return New YukonSetting(
            ItemTypes.MeasurementProfileFilePath,
            New List(Of Obdedex.MeasurementFramework.Values.ValueBase) From {StandardMeasurementProfileFilePathDefaultValue},
            StandardMeasurementProfileFilePathDefaultValue
        )
    End Function

    ''' <summary>
    ''' These entries are built without a selected value, unlike StandardSettingsMenuEntries, which
    ''' passes a default for each.
    ''' </summary>
    Public Shared ReadOnly Property StandardSettings As List(Of YukonSetting)
        Get
            ' Reading each Values property here forces that dictionary to be built first. The
            ' first access to this list therefore also builds the six dictionaries it draws on, if
            ' they are not built yet.
            If _standardSettings Is Nothing Then

                ' The entries appear in this order: TriggerSensor, TriggerLevel,
                ' IsSlowRiseWaveModeEnabled, IsDAPModeEnabled, EndOfExposureDelay,
                ' PrePulseDetectionEnabled. A caller that indexes the list depends on this order.
                _standardSettings = New List(Of YukonSetting) From {
                    New YukonSetting(ItemTypes.TriggerSensor, StandardTriggerSensorValues.Values.ToList()),
                    New YukonSetting(ItemTypes.TriggerLevel, StandardTriggerLevelValues.Values.ToList()),
                    New YukonSetting(ItemTypes.IsSlowRiseWaveModeEnabled, StandardICSlowRiseWaveModeEnabledValues.Values.ToList()),
                    New YukonSetting(ItemTypes.IsDAPModeEnabled, StandardIsDapDlpEnabledValues.Values.ToList()),
                    New YukonSetting(ItemTypes.EndOfExposureDelay, StandardEndOfExposureDelayValues.Values.ToList()),
                    New YukonSetting(ItemTypes.PrePulseDetectionEnabled, StandardAGMSPrePulseDetectionEnabledValues.Values.ToList())
                }

            End If

            Return _standardSettings
        End Get
    End Property

    ''' <summary>
    ''' Each entry carries an explicit default. Trigger sensor, trigger level and delay use the
    ''' shared default pairs, and every Boolean entry defaults to False.
    ''' </summary>
    Public Shared ReadOnly Property StandardSettingsMenuEntries As List(Of YukonSetting)
        Get
            If _standardSettingsMenuEntries Is Nothing Then
                ' Within each entry, the arguments are evaluated left to right. The property call,
                ' such as StandardNoPaddleValues, therefore builds its dictionary before the Last
                ' call reads the backing field. Reversing that order would read a Nothing field on
                ' first access.
                _standardSettingsMenuEntries = New List(Of YukonSetting) From {
                    New YukonSetting(ItemTypes.TriggerSensor, StandardTriggerSensorValues.Values.ToList(), _standardTriggerSourceDefaultValue.Value),
                    New YukonSetting(ItemTypes.TriggerLevel, StandardTriggerLevelValues.Values.ToList(), _standardTriggerLevelDefaultValue.Value),
                    New YukonSetting(ItemTypes.EndOfExposureDelay, StandardEndOfExposureDelayValues.Values.ToList(), _standardEndOfExposureDelayDefaultValue.Value),
                    New YukonSetting(ItemTypes.NoPaddle, StandardNoPaddleValues.Values.ToList(), _standardNoPaddleValues.Last.Value),
                    New YukonSetting(ItemTypes.ExtraAl, StandardExtraAlValues.Values.ToList(), _standardExtraAlValues.Last.Value),
                    New YukonSetting(ItemTypes.IsICEnabled, StandardIsICEnabledValues.Values.ToList(), _standardIsICEnabledValues.Last.Value),
                    New YukonSetting(ItemTypes.IsSlowRiseWaveModeEnabled, StandardICWaveModeEnabledValues.Values.ToList(), _standardICWaveModeEnabledValues.Last.Value),
                    New YukonSetting(ItemTypes.IsDAPModeEnabled, StandardIsDapDlpEnabledValues.Values.ToList(), _standardIsDapDlpEnabledValues.Last.Value),
                    New YukonSetting(ItemTypes.IsDDEnabled, StandardIsDDEnabledValues.Values.ToList(), _standardIsDDEnabledValues.Last.Value),
                    New YukonSetting(ItemTypes.IsMAEnabled, StandardIsMAEnabledValues.Values.ToList(), _standardIsMAEnabledValues.Last.Value)
            }
            End If

            ' The menu holds ten entries, and none has a counterpart in StandardSettings for
            ' NoPaddle, ExtraAl, IsICEnabled, IsDDEnabled or IsMAEnabled.
            Return _standardSettingsMenuEntries
        End Get
    End Property

    ''' <summary>
    ''' Only StandardSettingsMenuEntries reads this dictionary. Its selected default comes from the
    ''' False pair, which is inserted last.
    ''' </summary>
    Public Shared ReadOnly Property StandardNoPaddleValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            If _standardNoPaddleValues Is Nothing Then
                _standardNoPaddleValues = New Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {True, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(True)},
                    {False, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(False)}
                }
            End If

            Return _standardNoPaddleValues
        End Get
    End Property


    ''' <summary>
    ''' Only StandardSettingsMenuEntries reads this dictionary, under ExtraAl. Its default comes
    ''' from the last-added False pair.
    ''' </summary>
    Public Shared ReadOnly Property StandardExtraAlValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            If _standardExtraAlValues Is Nothing Then
                _standardExtraAlValues = New Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {True, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(True)},
                    {False, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(False)}
                }
            End If

            Return _standardExtraAlValues
        End Get
    End Property


    ''' <summary>
    ''' Only StandardSettingsMenuEntries reads this dictionary, under IsICEnabled. Its default again
    ''' comes from the last-added False pair.
    ''' </summary>
    Public Shared ReadOnly Property StandardIsICEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            If _standardIsICEnabledValues Is Nothing Then
                _standardIsICEnabledValues = New Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {True, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(True)},
                    {False, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(False)}
                }
            End If

            Return _standardIsICEnabledValues
        End Get
    End Property

    ''' <summary>
    ''' Only StandardSettingsMenuEntries reads this dictionary, under IsDDEnabled, and it defaults
    ''' to the False entry.
    ''' </summary>
    Public Shared ReadOnly Property StandardIsDDEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            If _standardIsDDEnabledValues Is Nothing Then
                _standardIsDDEnabledValues = New Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {True, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(True)},
                    {False, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(False)}
                }
            End If

            Return _standardIsDDEnabledValues
        End Get
    End Property

    ''' <summary>
    ''' Only StandardSettingsMenuEntries reads this dictionary, under IsMAEnabled. It is built the
    ''' same way as the others, True first and then False.
    ''' </summary>
    Public Shared ReadOnly Property StandardIsMAEnabledValues As Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase)
        Get
            If _standardIsMAEnabledValues Is Nothing Then
                _standardIsMAEnabledValues = New Dictionary(Of Boolean, Obdedex.MeasurementFramework.Values.ValueBase) From {
                    {True, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(True)},
                    {False, New Obdedex.MeasurementFramework.Values.ValueOfBoolean(False)}
                }
            End If

            Return _standardIsMAEnabledValues
        End Get
    End Property

    ''' <summary>
    ''' The two W/Al entries share anode and filter and differ only by id and modality. The Mo and
    ''' other W entries leave MSCalModality unset.
    ''' </summary>
    Public Shared ReadOnly Property StandardCalibrationsMenuEntries As List(Of YukonCalibration)
        Get
            ' The six MSCalId values are all distinct, so a caller can tell the entries apart by
            ' id, including the two W/Al entries "WAl-Diag" and "WAl". The list order places
            ' "WAl-Diag" first and "WAl" last.
            If _standardCalibrationsMenuEntries Is Nothing Then
                _standardCalibrationsMenuEntries = New List(Of YukonCalibration) From {
                    New YukonCalibration(New RawCalibration With {.MSCalId = "WAl-Diag", .MSCalAnode = "W", .MSCalFilter = "Al", .MSCalModality = "Diagnostic"}),
                    New YukonCalibration(New RawCalibration With {.MSCalId = "MoMo", .MSCalAnode = "Mo", .MSCalFilter = "Mo"}),
                    New YukonCalibration(New RawCalibration With {.MSCalId = "MoRh", .MSCalAnode = "Mo", .MSCalFilter = "Rh"}),
                    New YukonCalibration(New RawCalibration With {.MSCalId = "WAg", .MSCalAnode = "W", .MSCalFilter = "Ag"}),
                    New YukonCalibration(New RawCalibration With {.MSCalId = "WRh", .MSCalAnode = "W", .MSCalFilter = "Rh"}),
                    New YukonCalibration(New RawCalibration With {.MSCalId = "WAl", .MSCalAnode = "W", .MSCalFilter = "Al", .MSCalModality = "Mammo"})
                }
            End If

            ' The cached list and its YukonCalibration objects are shared. A change to one
            ' calibration is seen by every caller that reads this property.
            Return _standardCalibrationsMenuEntries
        End Get
    End Property

    ''' <summary>
    ''' Created once when the type initializes, so each mode property returns the same instance on
    ''' every call.
    ''' </summary>
    Private Shared _standardMeasurementModeAutoValue As Obdedex.MeasurementFramework.Values.ValueBase = New Obdedex.MeasurementFramework.Values.ValueOfString("Auto")
    ''' <summary>
    ''' The value object here is created by the field initializer, not lazily like the dictionaries
    ''' above. It exists as soon as any shared member of the class is touched.
    ''' </summary>
    Public Shared ReadOnly Property StandardMeasurementModeAutoValue As Obdedex.MeasurementFramework.Values.ValueBase
        Get
            Return _standardMeasurementModeAutoValue
        End Get
    End Property

    ''' <summary>
    ''' The text "Manual" is a literal, not a DeviceStrings resource. Unlike the trigger level
    ''' labels, it does not change with the resources.
    ''' </summary>
    Private Shared _standardMeasurementModeManualValue As Obdedex.MeasurementFramework.Values.ValueBase = New Obdedex.MeasurementFramework.Values.ValueOfString("Manual")
    Public Shared ReadOnly Property StandardMeasurementModeManualValue As Obdedex.MeasurementFramework.Values.ValueBase
        Get
            Return _standardMeasurementModeManualValue
        End Get
    End Property

    ''' <summary>
    ''' The property name says CustomProfile, while the wrapped text is "Profile". A caller
    ''' comparing text must use "Profile".
    ''' </summary>
    Private Shared _standardMeasurementModeCustomProfileValue As Obdedex.MeasurementFramework.Values.ValueBase = New Obdedex.MeasurementFramework.Values.ValueOfString("Profile")
    Public Shared ReadOnly Property StandardMeasurementModeCustomProfileValue As Obdedex.MeasurementFramework.Values.ValueBase
        Get
            Return _standardMeasurementModeCustomProfileValue
        End Get
    End Property

    ''' <summary>
    ''' The wrapped text is "Library" rather than the property name. Like the other three mode
    ''' values, it is one shared instance that is never rebuilt.
    ''' </summary>
    Private Shared _standardMeasurementModeLibraryProfileValue As Obdedex.MeasurementFramework.Values.ValueBase = New Obdedex.MeasurementFramework.Values.ValueOfString("Library")
    Public Shared ReadOnly Property StandardMeasurementModeLibraryProfileValue As Obdedex.MeasurementFramework.Values.ValueBase
        Get
            Return _standardMeasurementModeLibraryProfileValue
        End Get
    End Property

End Class
