Imports System.Collections.Generic
Imports System.Runtime.Serialization
Imports System.Text.RegularExpressions
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

''' <summary>
''' Dictionary to keep a relationship between prefixed item keys and sensor types.
''' </summary>
<Serializable()>
Public NotInheritable Class SensorDictionary
    Inherits Dictionary(Of String, SensorType)

    ''' <summary>
    ''' Built on the first read of Default and then reused.
    ''' </summary>
    Private Shared _singleton As SensorDictionary = Nothing

    ''' <summary>
    ''' Gets the singleton instance of the sensor dictionary.
    ''' </summary>
    ''' <returns>Sensor dictionary instance.</returns>
    Public Shared ReadOnly Property [Default] As SensorDictionary
        Get
            If _singleton Is Nothing Then
                CreateStandard()
            End If

            Return _singleton
        End Get
    End Property

    Private ReadOnly _sensorkeyFromSensorTypeDictionary As Dictionary(Of SensorType, String)
    Private Const _delimiter As Char = ":"c

    Private Sub New()
        _sensorkeyFromSensorTypeDictionary = New Dictionary(Of SensorType, String)
    End Sub

    ''' <summary>
    ''' Deserialization constructor; the reverse map always starts empty.
    ''' </summary>
    Private Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
        _sensorkeyFromSensorTypeDictionary = New Dictionary(Of SensorType, String)
    End Sub

    ''' <summary>
    ''' Creates the standard sensor dictionary.
    ''' </summary>
    Private Shared Sub CreateStandard()
        ' Sensor values must be distinct. PopulateKeyForSensorDictionary adds each value as a key,
        ' and a repeated sensor would throw.
        Dim standard As SensorDictionary = New SensorDictionary From {
            {"Dg", Sensors.Digitizer},
            {"Ms", Sensors.Multi},
            {"Dd", Sensors.DoseDiode},
            {"Ic", Sensors.IonChamber},
            {"Dp", Sensors.DAPChamber},
            {"Dl", Sensors.DLPChamber},
            {"Ma", Sensors.mA},
            {"Light", Sensors.Light},
            {"Dc", Sensors.DAPCheckPlus},
            {"Dy", Sensors.Dynalyzer},
            {"Sys", Sensors.System},
            {"Gen", Sensors.Null}
        }
        standard.PopulateKeyForSensorDictionary()
        System.Threading.Volatile.Write(_singleton, standard)
    End Sub

    ''' <summary>
    ''' Tries to split a <paramref name="combinedKey"/> into the sensorKey part. The sensor delimiter must be a ":" between the parts, if the part is longer than one character.
    ''' </summary>
    ''' <exception cref="ArgumentNullException">Thrown when <paramref name="combinedKey"/> is null.</exception>
    ''' <param name="combinedKey">The combined key.</param>
    ''' <returns>The sensor key.</returns>
    Public Shared Function GetSensorKeyFromCombinedKey(combinedKey As String) As String
        ' Whitespace-only keys throw as well as Nothing.
        If String.IsNullOrWhiteSpace(combinedKey) Then Throw New ArgumentNullException(NameOf(combinedKey))
        ' A key containing ":" is split there; otherwise it splits before the first capital after
        ' a lowercase letter. "Dg:Foo" and "DgSamplesPerSecond" both give "Dg".
        Dim keyParts As IEnumerable(Of String) = If(combinedKey.Contains(_delimiter), SplitOnDelimiter(combinedKey), SplitCamelCase(combinedKey))
        Return keyParts.First()
    End Function

    ''' <summary>
    ''' Tries to split a <paramref name="combinedKey"/> into the ItemTypeKey part. The sensor delimiter must be a ":" between the parts, if the part is longer than one character.
    ''' </summary>
    ''' <exception cref="ArgumentNullException">Thrown when <paramref name="combinedKey"/> is null.</exception>
    ''' <param name="combinedKey">The combined key.</param>
    ''' <returns>The item type key.</returns>
    Public Shared Function GetTypeKeyFromCombinedKey(combinedKey As String) As String
        If String.IsNullOrWhiteSpace(combinedKey) Then Throw New ArgumentNullException(NameOf(combinedKey))
        ' The prefix plus any ":" is cut off. "Dg:Foo" gives "Foo", "DgSamplesPerSecond" gives
        ' "SamplesPerSecond", and a key with no split point gives "".
        Return combinedKey.Substring(If(combinedKey.Contains(_delimiter), SplitOnDelimiter(combinedKey).First() & ":", SplitCamelCase(combinedKey).First()).Length)
    End Function

    Private Shared Function SplitCamelCase(inputCamelCaseString As String) As IEnumerable(Of String)
        Return Regex.Split(inputCamelCaseString, "(?<=[a-z])([A-Z])")
    End Function

    Private Shared Function SplitOnDelimiter(inputString As String) As IEnumerable(Of String)
        Return inputString.Split(_delimiter)
    End Function

    ''' <summary>
    ''' Gets the sensor key.
    ''' </summary>
    ''' <param name="sensor">Current sensor type.</param>
    ''' <returns>Sensor key.</returns>
    Public Function GetSensorKey(sensor As SensorType) As String
        ' Throws KeyNotFoundException for a sensor missing from the reverse map.
        Return _sensorkeyFromSensorTypeDictionary(sensor)
    End Function

    Private Sub PopulateKeyForSensorDictionary()
        For Each sensor In Me
            _sensorkeyFromSensorTypeDictionary.Add(sensor.Value, sensor.Key)
        Next
    End Sub

End Class
