' Reads trigger settings from a JSON file in the user's application-data folder and returns a flat
' list with one TriggerSettings per known sensor and trigger-level pair. The document is walked
' three levels deep: top-level properties name sensors, each sensor object holds trigger-level
' objects, and those hold setting values. At every level, keys absent from the lookup tables built
' in the constructor are ignored. Each entry starts from marker values, takes only the settings
' the file supplies, then gets its source, channel and level from the enclosing keys. Read and
' parse failures are wrapped in TriggerSettingsConfigurationLoaderException.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.IO.Abstractions
Imports System.Runtime.Serialization
Imports Newtonsoft.Json.Linq
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer

Public Class TriggerSettingsConfigurationLoader
    Implements ILoadTriggerSettingsConfiguration

    ReadOnly _fileSystem As IFileSystem

    Sub New()
        ' Uses the real disk through System.IO.Abstractions; the other constructor accepts any
        ' IFileSystem.
        Me.New(New FileSystem())
    End Sub

    Sub New(fileSystem As IFileSystem)
        _fileSystem = fileSystem
        ' The path depends on the current user's ApplicationData folder and is fixed once per
        ' instance.
        ConfigurationFilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Talbelia", "Accu-Gold 3", "TriggerConfig.json")

        ' Maps each sensor key to its trigger source and digitizer input. IonChamber and
        ' DAPChamber both use Channel2 but differ in source.
        _jsonPropertyNameToSensorMap = New Dictionary(Of String, Tuple(Of TriggerSource, DigitizerInput))
        _jsonPropertyNameToSensorMap.Add("MultiSensor", New Tuple(Of TriggerSource, DigitizerInput)(TriggerSource.Sensor, DigitizerInput.Channel4))
        _jsonPropertyNameToSensorMap.Add("IonChamber", New Tuple(Of TriggerSource, DigitizerInput)(TriggerSource.Obdedex, DigitizerInput.Channel2))
        _jsonPropertyNameToSensorMap.Add("DoseDiode", New Tuple(Of TriggerSource, DigitizerInput)(TriggerSource.LineVoltageTrigger, DigitizerInput.Channel5))
        _jsonPropertyNameToSensorMap.Add("DAPChamber", New Tuple(Of TriggerSource, DigitizerInput)(TriggerSource.ExternalTrigger, DigitizerInput.Channel2))

        ' JSON level names differ from the enum names; for example, "LowTrigger" maps to
        ' TriggerLevel.Low.
        _jsonPropertyNameToTriggerLevelMap = New Dictionary(Of String, TriggerLevel)
        _jsonPropertyNameToTriggerLevelMap.Add("FreeRun", TriggerLevel.FreeRun)
        _jsonPropertyNameToTriggerLevelMap.Add("LowTrigger", TriggerLevel.Low)
        _jsonPropertyNameToTriggerLevelMap.Add("StandardTrigger", TriggerLevel.Standard)
        _jsonPropertyNameToTriggerLevelMap.Add("HighTrigger", TriggerLevel.High)

        ' Each setter converts the token with ToObject. A value that cannot convert throws from
        ' Newtonsoft outside any Try, so it is not wrapped in the loader exception.
        _jsonPropertyNameToTriggerSettingsMap = New Dictionary(Of String, Action(Of TriggerSettings, JToken))
        _jsonPropertyNameToTriggerSettingsMap.Add("StartTriggerThreshold", Sub(element, value) element.StartThreshold = value.ToObject(Of Double))
        _jsonPropertyNameToTriggerSettingsMap.Add("StopTriggerThreshold", Sub(element, value) element.StopThreshold = value.ToObject(Of Double))
        ' Some JSON names differ from the properties they set: "RelativeStopTrigger" sets
        ' RelativeStopThreshold, and below, "ZeroingBlockCount" sets InitialZeroInitBlockCount.
        _jsonPropertyNameToTriggerSettingsMap.Add("RelativeStopTrigger", Sub(element, value) element.RelativeStopThreshold = value.ToObject(Of Double))
        _jsonPropertyNameToTriggerSettingsMap.Add("StartTimeConstantSamples", Sub(element, value) element.StartTimeFilterSamples = value.ToObject(Of Integer))
        _jsonPropertyNameToTriggerSettingsMap.Add("StopTimeConstantSamples", Sub(element, value) element.StopTimeFilterSamples = value.ToObject(Of Integer))
        _jsonPropertyNameToTriggerSettingsMap.Add("ZeroingBlockCount", Sub(element, value) element.InitialZeroInitBlockCount = value.ToObject(Of Integer))
        _jsonPropertyNameToTriggerSettingsMap.Add("SubsequentZeroingBlockCount", Sub(element, value) element.SubsequentZeroInitBlockCount = value.ToObject(Of Integer))
        _jsonPropertyNameToTriggerSettingsMap.Add("RealtimeUpdateBlockCount", Sub(element, value) element.RealtimeUpdateBlockCount = value.ToObject(Of Integer))

    End Sub


    ''' <summary>
    ''' These dictionaries use the default ordinal, case-sensitive string comparer, so "multisensor"
    ''' or "lowtrigger" would be silently skipped.
    ''' </summary>
    ReadOnly _jsonPropertyNameToSensorMap As Dictionary(Of String, Tuple(Of TriggerSource, DigitizerInput))
    ReadOnly _jsonPropertyNameToTriggerLevelMap As Dictionary(Of String, TriggerLevel)
    ReadOnly _jsonPropertyNameToTriggerSettingsMap As Dictionary(Of String, Action(Of TriggerSettings, JToken))

    Public ReadOnly Property ConfigurationFilePath As String Implements ILoadTriggerSettingsConfiguration.ConfigurationFilePath

    ''' <summary>
    ''' Load does not call CanLoad first; a missing file surfaces as a
    ''' TriggerSettingsConfigurationLoaderException from the read step.
    ''' </summary>
    Public Function Load() As ReadOnlyCollection(Of TriggerSettings) Implements ILoadTriggerSettingsConfiguration.Load
        Dim config = TryLoadConfigFile()
        Dim json = TryParseJsonContent(config)
        Dim result = ParseSensorObjects(json)
        Return New ReadOnlyCollection(Of TriggerSettings)(result)
    End Function

    Public Function CanLoad() As Boolean Implements ILoadTriggerSettingsConfiguration.CanLoad
        ' Only checks that the file exists, not that it is readable or holds valid JSON.
        Return _fileSystem.File.Exists(ConfigurationFilePath)
    End Function

    Private Function TryLoadConfigFile() As String
        Try
            Return _fileSystem.File.ReadAllText(ConfigurationFilePath)
        Catch e As Exception
            ' Any read failure, such as a missing folder or denied access, is rethrown with the
            ' path in the message and the original as the inner exception.
            Throw New TriggerSettingsConfigurationLoaderException("Couldn't load config file '" & ConfigurationFilePath & "'!", e)
        End Try
    End Function

    Private Function TryParseJsonContent(content As String) As JObject
        Try
            ' JObject.Parse requires a top-level object, so empty text or a top-level array also
            ' lands in this Catch. The message embeds the whole file content.
            Return JObject.Parse(content)
        Catch e As Exception
            Throw New TriggerSettingsConfigurationLoaderException("Couldn't parse JSON document '" & content & "'!", e)
        End Try
    End Function

    Private Function ParseSensorObjects(sensorObjects As JObject) As List(Of TriggerSettings)
        Dim result As New List(Of TriggerSettings)
        For Each sensorJson In sensorObjects
            If _jsonPropertyNameToSensorMap.ContainsKey(sensorJson.Key) Then
                ' A known sensor key whose value is not an object, such as null or a number,
                ' throws InvalidCastException here, and it is not wrapped.
                Dim sensorObject = CType(sensorJson.Value, JObject)
                Dim triggerLevels = ParseTriggerLevelObjects(sensorObject, sensorJson.Key)
                result.AddRange(triggerLevels)
            End If
        Next
        Return result
    End Function

    Private Function ParseTriggerLevelObjects(triggerLevelObjects As JObject, sensorIdentifier As String) As List(Of TriggerSettings)
        Dim result As New List(Of TriggerSettings)
        ' Entries are added in the order the levels appear in the file, sensor by sensor.
        For Each sensorTriggerJson In triggerLevelObjects
            If _jsonPropertyNameToTriggerLevelMap.ContainsKey(sensorTriggerJson.Key) Then
                Dim triggerLevelObject = CType(sensorTriggerJson.Value, JObject)
                ' A fresh instance per level keeps entries from sharing values; settings absent
                ' from this level's object keep their marker values.
                Dim triggerSettings = CreateEmptyTriggerSettings()
                triggerSettings = ParseTriggerSettingsObject(triggerLevelObject, triggerSettings)
                ' Source, channel and level come only from the enclosing keys, because the
                ' settings table has no entries that could set them.
                triggerSettings.TriggerSource = _jsonPropertyNameToSensorMap(sensorIdentifier).Item1
                triggerSettings.TriggerChannel = _jsonPropertyNameToSensorMap(sensorIdentifier).Item2
                triggerSettings.TriggerLevel = _jsonPropertyNameToTriggerLevelMap(sensorTriggerJson.Key)
                result.Add(triggerSettings)
            End If
        Next
        Return result
    End Function

    Private Function ParseTriggerSettingsObject(triggerSettingsObject As JObject, triggerSettings As TriggerSettings) As TriggerSettings
        For Each triggerSettingsJson In triggerSettingsObject
            If _jsonPropertyNameToTriggerSettingsMap.ContainsKey(triggerSettingsJson.Key) Then
                _jsonPropertyNameToTriggerSettingsMap(triggerSettingsJson.Key).Invoke(triggerSettings, triggerSettingsJson.Value)
            End If
        Next
        ' The same instance passed in is filled in place and returned.
        Return triggerSettings
    End Function

    ''' <summary>
    ''' Any setting the file leaves out keeps these marker values: NaN, Integer.MinValue, or the
    ''' Undefined source and level on the Spare channel.
    ''' </summary>
    Private Function CreateEmptyTriggerSettings() As TriggerSettings
        Dim result As New TriggerSettings With {.TriggerSource = TriggerSource.Undefined,
                                                .TriggerChannel = DigitizerInput.Spare,
                                                .TriggerLevel = TriggerLevel.Undefined,
                                                .StartThreshold = Double.NaN,
                                                .StopThreshold = Double.NaN,
                                                .StartTimeFilterSamples = Integer.MinValue,
                                                .StopTimeFilterSamples = Integer.MinValue,
                                                .RelativeStopThreshold = Double.NaN,
                                                .InitialZeroInitBlockCount = Integer.MinValue,
                                                .SubsequentZeroInitBlockCount = Integer.MinValue,
                                                .RealtimeUpdateBlockCount = Integer.MinValue}
        Return result
    End Function
End Class

''' <summary>
''' Carries the four usual exception constructors; the protected one supports deserialization, as
''' the Serializable attribute expects.
''' </summary>
<Serializable()>
Public Class TriggerSettingsConfigurationLoaderException
    Inherits Exception

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class
