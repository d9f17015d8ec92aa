' Shared base for translators that write broker results into one SingleMeasurement through a
' MeasurementManipulator built in the constructor. The error and warning items it writes are keyed
' by the ErrorMessage or WaveWarningMessage item type, the Digitizer sensor and the fixed
' DeviceType. SetErrorMessage reads any existing error text first and appends the new message, so
' repeated errors collect in one item instead of replacing each other. ClearMeasurementError
' removes that item and sets health back to Ok. GetItemTypeAndSensorType resolves a raw result key
' into a type, unit and sensor, either from a full-key table or by splitting the key.
Imports System.Globalization
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions
Imports DeviceStrings = Talbelia.Astatine.Klondike.My.Resources.DeviceStrings

Public MustInherit Class MeasurementResultTranslatorBase
    Protected Shared ReadOnly Log As New Logger("Talbelia.Devices.Nugget.MeasurementResultTranslator")
    ''' <summary>
    ''' The items this class writes use this device type as the third part of their key.
    ''' </summary>
    Protected Shared ReadOnly DeviceType As DeviceType = DeviceTypes.AccuGoldUsbDevice

    Private ReadOnly _manipulator As MeasurementManipulator
    Private ReadOnly _measurement As SingleMeasurement

    Protected ReadOnly Property Measurement As SingleMeasurement
        Get
            Return _measurement
        End Get
    End Property

    Protected ReadOnly Property Manipulator As MeasurementManipulator
        Get
            Return _manipulator
        End Get
    End Property

    Protected Sub New(currentMeasurement As SingleMeasurement)
        If currentMeasurement Is Nothing Then
            Throw New ArgumentNullException(NameOf(currentMeasurement))
        End If

        _measurement = currentMeasurement
        ' Both fields refer to the same measurement: edits go through the manipulator, while reads
        ' such as GetPreviousErrorTextIfAny go straight to the measurement's item collection.
        _manipulator = New MeasurementManipulator(currentMeasurement)
    End Sub

    Protected Sub SetErrorMessage(message As String)
        ' Existing text is merged. For example, a previous "A" plus a new "B" gives "A", a
        ' newline, then "B". Sending "A" again leaves "A" unchanged.
        Dim messageText = GetPreviousErrorTextIfAny()

        If String.IsNullOrEmpty(messageText) Then
            messageText = message
        Else
            messageText = CombineErrorMessage(messageText, message)
        End If

        ' Get-or-create keeps a single error item for this key, and its value is the combined
        ' text.
        Manipulator.GetOrCreateItemWithValue(ItemTypes.ErrorMessage, Sensors.Digitizer, DeviceType, New ValueOfString(messageText))
    End Sub

    Protected Sub ClearMeasurementError()
        Manipulator.RemoveItem(ItemTypes.ErrorMessage, Sensors.Digitizer, DeviceType)
        Manipulator.SetHealth(MeasurementHealth.Ok)
    End Sub

    Private Function GetPreviousErrorTextIfAny() As String
        Dim messageText = String.Empty
        Dim key = New MeasurementItemIdentifierTriple(ItemTypes.ErrorMessage, Sensors.Digitizer, DeviceType)

        If _measurement.MeasurementItemCollection.Contains(key) Then
            Dim previousErrorMessageResult = _measurement.MeasurementItemCollection(key).Result
            ' The cast expects the error item to hold a ValueOfString, which is what
            ' SetErrorMessage stores.
            messageText = DirectCast(previousErrorMessageResult, ValueOfString).Data
        End If

        Return messageText
    End Function

    Private Shared Function CombineErrorMessage(sourceMessage As String, newMessage As String) As String
        ' This is a substring test, so a new message that already appears anywhere in the existing
        ' text is dropped, even as part of a longer line.
        If sourceMessage.Contains(newMessage) Then
            Return sourceMessage
        End If

        Return sourceMessage & vbNewLine & newMessage
    End Function

    Protected Sub SetWaveErrorMessage(message As String)
        ' Only the new message is passed, with no merging of earlier wave warnings, and health is
        ' not touched.
        Manipulator.GetOrCreateItemWithValue(ItemTypes.WaveWarningMessage, Sensors.Digitizer, DeviceType, New ValueOfString(message))
    End Sub

    ''' <summary>
    ''' Given a Dg or Ms key, look up the type and unit and sensor
    ''' </summary>
    ''' <remarks>
    ''' May return null if the key is not valid in any dictionary.
    ''' </remarks>
    Public Shared Function GetItemTypeAndSensorType(rawResult As KeyValuePair(Of String, MeasurementRawResult)) As Tuple(Of TypeAndUnit, SensorType)
        ' A blank key returns Nothing before the split, because the split helpers throw on blank
        ' input.
        If String.IsNullOrWhiteSpace(rawResult.Key) Then
            Return Nothing
        End If

        Dim key = rawResult.Key
        Dim typeKey = SensorDictionary.GetTypeKeyFromCombinedKey(key)
        Dim sensorKey = SensorDictionary.GetSensorKeyFromCombinedKey(key)

        ' A full-key entry wins; otherwise both the type part and the sensor part must be known.
        ' For "DgSamplesPerSecond" the split gives sensor "Dg" and type "SamplesPerSecond".
        If TypeAndUnitAndSensorDictionary.Default.ContainsKey(key) Then
            Return TypeAndUnitAndSensorDictionary.Default(key)
        ElseIf TypeAndUnitDictionary.Default.ContainsKey(typeKey) AndAlso SensorDictionary.Default.ContainsKey(sensorKey) Then
            Dim sensorType = SensorDictionary.Default(sensorKey)
            Dim typeAndUnit = TypeAndUnitDictionary.Default(typeKey)
            Return New Tuple(Of TypeAndUnit, SensorType)(typeAndUnit, sensorType)
        Else
            ' An unknown key is logged with its value and yields Nothing, so callers must check
            ' for Nothing.
            Log.Warn(String.Format(CultureInfo.InvariantCulture, "Could not translate key (Sensor: {0}, Type: {1}) with value {2}.", sensorKey, typeKey, rawResult.Value.Result.ToString()))
            Return Nothing
        End If
    End Function
End Class
