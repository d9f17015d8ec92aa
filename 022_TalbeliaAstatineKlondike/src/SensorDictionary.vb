' Maps the sensor prefix of broker keys to sensor types through one lazily built shared instance,
' and keeps a reverse map from sensor type back to prefix. The shared helpers split a combined key
' at its first change from lower to upper case into a prefix and a type part. CreateStandard fills
' the forward entries, builds the reverse map from them, and only then adds "Sys", so Digitizer
' maps back to "Dg" alone.
Imports System.Text.RegularExpressions
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

''' <summary>
''' A dictionary to translate key values from the broker response to sensor types
''' </summary>
<Serializable>
Public NotInheritable Class SensorDictionary
    Inherits Dictionary(Of String, SensorType)

#Region "Constructor/ Standard Values"

    Private Shared _singleton As SensorDictionary = Nothing
    Private ReadOnly _sensorkeyFromSensorTypeDictionary As Dictionary(Of SensorType, String)

    Public Shared ReadOnly Property [Default] As SensorDictionary
        Get
            ' Created lazily with no locking; the first read of Default builds the table.
            If _singleton Is Nothing Then
                CreateStandard()
            End If
            Return _singleton
        End Get
    End Property

    Private Sub New()
        _sensorkeyFromSensorTypeDictionary = New Dictionary(Of SensorType, String)()
    End Sub

    ''' <summary>
    ''' Serialization constructor. The reverse map starts empty here and is not rebuilt, so
    ''' GetSensorKey on such an instance finds no sensor.
    ''' </summary>
    Private Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        _sensorkeyFromSensorTypeDictionary = New Dictionary(Of SensorType, String)()
    End Sub

    Private Shared Sub CreateStandard()
        _singleton = New SensorDictionary
        _singleton.Add("Dg", Sensors.Digitizer)
        _singleton.Add("Ms", Sensors.Multi)
        _singleton.Add("Dd", Sensors.DoseDiode)
        _singleton.Add("Ic", Sensors.IonChamber)
        _singleton.Add("Dp", Sensors.DAPChamber)
        _singleton.Add("Ma", Sensors.mA)
        _singleton.Add("Light", Sensors.Light)
        _singleton.Add("Dc", Sensors.DAPCheckPlus)

        ' This must run before "Sys" is added. Digitizer already has a reverse entry, and a second
        ' Add for it would throw on the duplicate key.
        _singleton.PopulateKeyForSensorDictionary()

        _singleton.Add("Sys", Sensors.Digitizer)
    End Sub

    Public Shared Function GetSensorKeyFromCombinedKey(combinedKey As String) As String
        If String.IsNullOrWhiteSpace(combinedKey) Then
            Throw New ArgumentNullException(NameOf(combinedKey))
        End If

        ' For "MsCalName" the split yields "Ms" first. A key with no change from lower to upper
        ' case, such as "Light", comes back whole.
        Return SplitCamelCase(combinedKey).First
    End Function

    Public Shared Function GetTypeKeyFromCombinedKey(combinedKey As String) As String
        If String.IsNullOrWhiteSpace(combinedKey) Then
            Throw New ArgumentNullException(NameOf(combinedKey))
        End If

        Dim sensorPrefix = SplitCamelCase(combinedKey).First
        ' Returns the remainder after the prefix, for example "CalName" from "MsCalName". It is
        ' empty when the whole key is the prefix, as with "Light".
        Return combinedKey.Substring(sensorPrefix.Length)
    End Function

    Private Shared Function SplitCamelCase(inputCamelCaseString As String) As IEnumerable(Of String)
        ' The captured uppercase letter becomes its own element, but callers here take only the
        ' first element.
        Return Regex.Split(inputCamelCaseString, "(?<=[a-z])([A-Z])")
    End Function

    Public Function GetSensorKey(sensor As SensorType) As String
        ' Throws KeyNotFoundException for a sensor type that is not in the reverse map.
        Return _sensorkeyFromSensorTypeDictionary(sensor)
    End Function

    Private Sub PopulateKeyForSensorDictionary()
        For Each sensorValue In Me
            _sensorkeyFromSensorTypeDictionary.Add(sensorValue.Value, sensorValue.Key)
        Next
    End Sub

#End Region

End Class
