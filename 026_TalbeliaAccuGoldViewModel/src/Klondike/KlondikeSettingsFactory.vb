' Builds and caches the fixed value tables for Klondike settings and turns them into
' KlondikeSetting objects. Each table is a shared dictionary, created the first time its property
' is read and kept for the life of the process. Every caller therefore gets the same dictionary
' and the same ValueBase instances. The dictionary keys are the raw values callers look up with,
' such as a Boolean or a delay number, and the dictionary Values become the case list of a
' setting. The class has only shared members and cannot be instantiated.
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Klondike
Public NotInheritable Class KlondikeSettingsFactory

#Region "private fields"

    ''' <summary>
    ''' Backing fields for the lazily created tables below. Each stays Nothing until its property is
    ''' first read.
    ''' </summary>
    Private Shared _standardTriggerSensorValues As Dictionary(Of SensorType, ValueBase)
    Private Shared _standardTriggerLevelValues As Dictionary(Of String, ValueBase)
    ''' <summary>
    ''' These tables are keyed by Double, so a lookup must use the exact stored number, for example
    ''' 0.2 for the smallest standard delay. A computed value that differs even slightly will not
    ''' match.
    ''' </summary>
    Private Shared _standardEndOfExposureDelayValues As Dictionary(Of Double, ValueBase)
    Private Shared _legacyEndOfExposureDelayValues As Dictionary(Of Double, ValueBase)
    Private Shared _standardDynamicStopTriggerEnabledValues As Dictionary(Of Boolean, ValueBase)
    Private Shared _standardICWaveModeEnabledValues As Dictionary(Of Boolean, ValueBase)
    Private Shared _standardAGMSPrePulseDetectionEnabledValues As Dictionary(Of Boolean, ValueBase)
    Private Shared _standardFullResolutionWaveAutoDownloadEnabledValues As Dictionary(Of Boolean, ValueBase)
    Private Shared _standardMeasurementProfileFilePathDefaultValue As ValueOfString
    Private Shared _standardSettings As List(Of KlondikeSetting)

#End Region

#Region "properties"

    ''' <summary>
    ''' Keys are fixed English names used for lookup, while each value holds text read from the
    ''' Klondike resources. Because the table is cached, that text is read only once, on first
    ''' access.
    ''' </summary>
    Public Shared ReadOnly Property StandardTriggerLevelValues As Dictionary(Of String, ValueBase)
        Get
            If _standardTriggerLevelValues Is Nothing Then
                _standardTriggerLevelValues = New Dictionary(Of String, ValueBase) From {
                    {"Free", New ValueOfString(My.Resources.KlondikeResources.KlondikeSettings_TriggerLevel_Free)},
                    {"Low", New ValueOfString(My.Resources.KlondikeResources.KlondikeSettings_TriggerLevel_Low)},
                    {"Standard", New ValueOfString(My.Resources.KlondikeResources.KlondikeSettings_TriggerLevel_Standard)},
                    {"High", New ValueOfString(My.Resources.KlondikeResources.KlondikeSettings_TriggerLevel_High)}}
            End If
            Return _standardTriggerLevelValues
        End Get
    End Property

    ''' <summary>
    ''' Key and value wrap the same Sensors entry, so each SensorType maps to its own value object.
    ''' </summary>
    Public Shared ReadOnly Property StandardTriggerSensorValues As Dictionary(Of SensorType, ValueBase)
        Get
            If _standardTriggerSensorValues Is Nothing Then
                _standardTriggerSensorValues = New Dictionary(Of SensorType, ValueBase) From {
                    {Sensors.Multi, New ValueOfSensorType(Sensors.Multi)},
                    {Sensors.DoseDiode, New ValueOfSensorType(Sensors.DoseDiode)},
                    {Sensors.IonChamber, New ValueOfSensorType(Sensors.IonChamber)},
                    {Sensors.DAPChamber, New ValueOfSensorType(Sensors.DAPChamber)},
                    {Sensors.mA, New ValueOfSensorType(Sensors.mA)},
                    {Sensors.Light, New ValueOfSensorType(Sensors.Light)},
                    {Sensors.DAPCheckPlus, New ValueOfSensorType(Sensors.DAPCheckPlus)}}
            End If

            Return _standardTriggerSensorValues
        End Get
    End Property

    ''' <summary>
    ''' Gets a table of end of exposure delays to consider for standard visibility.
    ''' </summary>
    ''' <returns>Standard case values for AG-MS end of exposure delay</returns>
    Public Shared ReadOnly Property StandardEndOfExposureDelayValues As Dictionary(Of Double, ValueBase)
        Get
            ' Keys are delays as numbers. Keys 3, 5 and 8 map to ValueOfDouble values in seconds
            ' with the same number, but the 0.2 key maps to the string "Min" instead of a number.
            If _standardEndOfExposureDelayValues Is Nothing Then
                _standardEndOfExposureDelayValues = New Dictionary(Of Double, ValueBase) From {
                    {0.2, New ValueOfString("Min")},
                    {3, New ValueOfDouble(3, 1, StandardUnits.Second)},
                    {5, New ValueOfDouble(5, 1, StandardUnits.Second)},
                    {8, New ValueOfDouble(8, 1, StandardUnits.Second)}}
            End If

            Return _standardEndOfExposureDelayValues
        End Get
    End Property

    ''' <summary>
    ''' Gets a table of end of exposure delays to consider for legacy visibility.
    ''' </summary>
    ''' <returns>Legacy case values for AG-MS end of exposure delay</returns>
    Public Shared ReadOnly Property LegacyEndOfExposureDelayValues As Dictionary(Of Double, ValueBase)
        Get
            ' Same shape as the standard table except for the smallest entry: key 1, with a
            ' numeric one-second value, replaces the 0.2 key and its "Min" text.
            If _legacyEndOfExposureDelayValues Is Nothing Then
                _legacyEndOfExposureDelayValues = New Dictionary(Of Double, ValueBase) From {
                    {1, New ValueOfDouble(1, 1, StandardUnits.Second)},
                    {3, New ValueOfDouble(3, 1, StandardUnits.Second)},
                    {5, New ValueOfDouble(5, 1, StandardUnits.Second)},
                    {8, New ValueOfDouble(8, 1, StandardUnits.Second)}}
            End If

            Return _legacyEndOfExposureDelayValues
        End Get
    End Property

    ''' <summary>
    ''' Each Boolean table maps both True and False to ValueOfBoolean wrappers, so indexing with any
    ''' Boolean always finds an entry. The four Boolean tables hold separate instances.
    ''' </summary>
    Public Shared ReadOnly Property StandardDynamicStopTriggerEnabledValues As Dictionary(Of Boolean, ValueBase)
        Get
            If _standardDynamicStopTriggerEnabledValues Is Nothing Then
                _standardDynamicStopTriggerEnabledValues = New Dictionary(Of Boolean, ValueBase) From {
                    {True, New ValueOfBoolean(True)},
                    {False, New ValueOfBoolean(False)}}
            End If

            Return _standardDynamicStopTriggerEnabledValues
        End Get
    End Property

    Public Shared ReadOnly Property StandardICWaveModeEnabledValues As Dictionary(Of Boolean, ValueBase)
        Get
            If _standardICWaveModeEnabledValues Is Nothing Then
                _standardICWaveModeEnabledValues = New Dictionary(Of Boolean, ValueBase) From {
                    {True, New ValueOfBoolean(True)},
                    {False, New ValueOfBoolean(False)}}
            End If

            Return _standardICWaveModeEnabledValues
        End Get
    End Property

    Public Shared ReadOnly Property StandardAGMSPrePulseDetectionEnabledValues As Dictionary(Of Boolean, ValueBase)
        Get
            If _standardAGMSPrePulseDetectionEnabledValues Is Nothing Then
                _standardAGMSPrePulseDetectionEnabledValues = New Dictionary(Of Boolean, ValueBase) From {
                    {True, New ValueOfBoolean(True)},
                    {False, New ValueOfBoolean(False)}}
            End If

            Return _standardAGMSPrePulseDetectionEnabledValues
        End Get
    End Property

    Public Shared ReadOnly Property StandardFullResolutionWaveAutoDownloadEnabledValues As Dictionary(Of Boolean, ValueBase)
        Get
            If _standardFullResolutionWaveAutoDownloadEnabledValues Is Nothing Then
                _standardFullResolutionWaveAutoDownloadEnabledValues = New Dictionary(Of Boolean, ValueBase) From {
                    {True, New ValueOfBoolean(True)},
                    {False, New ValueOfBoolean(False)}}
            End If

            Return _standardFullResolutionWaveAutoDownloadEnabledValues
        End Get
    End Property

    ''' <summary>
    ''' A single cached string value whose text comes from the view model resources. It serves as
    ''' both the only case and the selection of the profile path setting.
    ''' </summary>
    Public Shared ReadOnly Property StandardMeasurementProfileFilePathDefaultValue As ValueOfString
        Get
            If _standardMeasurementProfileFilePathDefaultValue Is Nothing Then
                _standardMeasurementProfileFilePathDefaultValue = New ValueOfString(My.Resources.ViewModelResources.SettingsMenu_SelectMeasurementProfile_DefaultValue)
            End If

            Return _standardMeasurementProfileFilePathDefaultValue
        End Get
    End Property

    ''' <summary>
    ''' Creates a new setting and a fresh case list on each call. The selected case, however, is
    ''' looked up in the same cached dictionary, so it is the identical object found in Cases. For
    ''' example, passing False selects the ValueOfBoolean(False) instance held in the table.
    ''' </summary>
    Public Shared Function GetFullResolutionWaveAutoDownloadEnabledSetting(ByVal selectedValue As Boolean) As KlondikeSetting
        Return New KlondikeSetting(ItemTypes.FullResolutionWaveAutoDownloadEnabled, StandardFullResolutionWaveAutoDownloadEnabledValues.Values.ToList(), StandardFullResolutionWaveAutoDownloadEnabledValues(selectedValue))
    End Function

    ''' <summary>
    ''' Returns a setting with one case, where the list entry and the selection are the same cached
    ''' default value. A new list is built on each call, but the value object is shared.
    ''' </summary>
    Public Shared Function GetMeasurementProfileFilePathDefaultSetting() As KlondikeSetting
        Return New KlondikeSetting(ItemTypes.MeasurementProfileFilePath, New List(Of ValueBase) From {StandardMeasurementProfileFilePathDefaultValue}, StandardMeasurementProfileFilePathDefaultValue)
    End Function

    ''' <summary>
    ''' Returns the settings applicable for Klondike in standard case.
    ''' </summary>
    ''' <returns>Standard settings for Klondike</returns>
    Public Shared ReadOnly Property StandardSettings As List(Of KlondikeSetting)
        Get
            ' Built once from the standard tables for trigger sensor, trigger level, wave mode,
            ' end of exposure delay and pre-pulse detection. No selected case is given, so each
            ' SelectedCase is Nothing. Every later read returns the same list and the same setting
            ' objects.
            If _standardSettings Is Nothing Then
                _standardSettings = New List(Of KlondikeSetting) From {
                    New KlondikeSetting(ItemTypes.TriggerSensor, StandardTriggerSensorValues.Values.ToList()),
                        New KlondikeSetting(ItemTypes.TriggerLevel, StandardTriggerLevelValues.Values.ToList()),
                        New KlondikeSetting(ItemTypes.IsWaveModeEnabled, StandardICWaveModeEnabledValues.Values.ToList()),
                        New KlondikeSetting(ItemTypes.EndOfExposureDelay, StandardEndOfExposureDelayValues.Values.ToList()),
                        New KlondikeSetting(ItemTypes.PrePulseDetectionEnabled, StandardAGMSPrePulseDetectionEnabledValues.Values.ToList())}
            End If

            Return _standardSettings
        End Get
    End Property

#End Region

#Region "constructors"

    Private Sub New()
        'Don't allow creating objects of this type
    End Sub

#End Region
End Class
End Namespace
