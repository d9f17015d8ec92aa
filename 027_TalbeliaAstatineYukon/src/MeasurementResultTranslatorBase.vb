' Holds the measurement being filled and a manipulator built over it, and gives derived
' translators shared helpers. One helper writes error texts into four per-ROI error items (index 0
' general, 1–3 ROI), appending to any text already stored. Others clear the general error, write
' the wave warning, and resolve a raw result key into a type-with-unit and sensor pair. Key
' resolution tries the combined-key dictionary first and falls back to separate type and sensor
' lookups, logging keys that still cannot be resolved.
Imports System.Globalization
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions

''' <summary>
''' Base class which takes care that all results coming from the device are translated into items
''' The translation into a Datatype is handled in the individual derived concrete translators.
''' </summary>
Public MustInherit Class MeasurementResultTranslatorBase

    Protected Shared ReadOnly Log As New Logger("Talbelia.Devices.Nugget.MeasurementResultTranslator")
    ''' <summary>
    ''' Every item written by the translators carries this one device type, which is also part of
    ''' the identifier used to look error items up again.
    ''' </summary>
    Protected Shared ReadOnly [DeviceType] As DeviceType = DeviceTypes.AccuGoldUsbDevice

    Private ReadOnly _measurement As SingleMeasurement
    Private ReadOnly _manipulator As MeasurementManipulator

    Protected ReadOnly Property [Measurement] As SingleMeasurement
        Get
            Return _measurement
        End Get
    End Property

    Protected ReadOnly Property [Manipulator] As MeasurementManipulator
        Get
            Return _manipulator
        End Get
    End Property

    ''' <summary>
    ''' A null measurement is rejected up front. The manipulator is created once over the given
    ''' measurement and kept for the translator's lifetime.
    ''' </summary>
    Protected Sub New(currentMeasurement As SingleMeasurement)
        If currentMeasurement Is Nothing Then
            Throw New ArgumentNullException(NameOf(currentMeasurement))
        End If
        _measurement = currentMeasurement
        _manipulator = New MeasurementManipulator(currentMeasurement)
    End Sub

    ''' <summary>
    ''' Appends to the stored text of the same ROI. Example: stored "A" plus "B" gives "A", CRLF,
    ''' "B"; passing "A" again leaves it unchanged. An roiIndex outside 0–3 writes nothing.
    ''' </summary>
    Protected Sub SetErrorMessage(message As String, roiIndex As Integer)
        Dim errorMessage = GetPreviousErrorTextIfAny(roiIndex)
        If String.IsNullOrEmpty(errorMessage) Then
            errorMessage = message
        Else
            errorMessage = CombineErrorMessage(errorMessage, message)
        End If

        Select Case roiIndex
            Case 0
                Manipulator.GetOrCreateItemWithValue(ItemTypes.ErrorMessage,
                                      Sensors.Digitizer,
                                      DeviceType,
                                      New ValueOfString(errorMessage))

            Case 1
                Manipulator.GetOrCreateItemWithValue(ItemTypes.ErrorMessageRoi1,
                                      Sensors.Digitizer,
                                      DeviceType,
                                      New ValueOfString(errorMessage))

            Case 2
                Manipulator.GetOrCreateItemWithValue(ItemTypes.ErrorMessageRoi2,
                                      Sensors.Digitizer,
                                      DeviceType,
                                      New ValueOfString(errorMessage))
            Case 3
                Manipulator.GetOrCreateItemWithValue(ItemTypes.ErrorMessageRoi3,
                                      Sensors.Digitizer,
                                      DeviceType,
                                      New ValueOfString(errorMessage))
        End Select
    End Sub

    Protected Sub ClearMeasurementError()
        Manipulator.RemoveItem(ItemTypes.ErrorMessage, Sensors.Digitizer, DeviceType)
        Manipulator.SetHealth(MeasurementHealth.Healthy)
    End Sub

    ''' <summary>
    ''' Maps the ROI index to its error item type and reads the stored string of that item on the
    ''' digitizer sensor. Returns an empty string when the item is absent or the index is outside
    ''' 0–3.
    ''' </summary>
    Private Function GetPreviousErrorTextIfAny(roiIndex As Integer) As String
        Dim errorMessage As String = String.Empty
        Dim errorItem As ItemType
        Select Case roiIndex
            Case 0
                errorItem = ItemTypes.ErrorMessage
            Case 1
                errorItem = ItemTypes.ErrorMessageRoi1
            Case 2
                errorItem = ItemTypes.ErrorMessageRoi2
            Case 3
                errorItem = ItemTypes.ErrorMessageRoi3
            Case Else
                Return String.Empty
        End Select

        Dim identifier As New MeasurementItemIdentifierTriple(errorItem, Sensors.Digitizer, DeviceType)
        If _measurement.MeasurementItemCollection.Contains(identifier) Then
            errorMessage = CType(_measurement.MeasurementItemCollection.Item(identifier).Result, ValueOfString).Data
        End If
        Return errorMessage
    End Function

    Private Shared Function CombineErrorMessage(sourceMessage As String, newMessage As String) As String
        ' The check uses substring containment, so a new message that already appears anywhere in
        ' the existing text, even inside a longer line, is not appended.
        Return If(sourceMessage.Contains(newMessage), sourceMessage, sourceMessage + vbCrLf + newMessage)
    End Function

    ''' <summary>
    ''' There is no combining or ROI split here: the given text is passed straight to the single
    ''' wave warning item.
    ''' </summary>
    Protected Sub SetWaveErrorMessage(message As String)
        Manipulator.GetOrCreateItemWithValue(ItemTypes.WaveWarningMessage,
                                        Sensors.Digitizer,
                                        DeviceType,
                                        New ValueOfString(message))
    End Sub

    ''' <summary>
    ''' Tries to translate a KeyValuePair into a Nugget Enum tuple
    ''' </summary>
    Public Shared Function GetItemTypeAndSensorType(rawResult As KeyValuePair(Of String, MeasurementRawResult)) _
        As Tuple(Of TypeAndUnit, SensorType)
        ' Blank or whitespace keys resolve to Nothing without logging.
        If String.IsNullOrWhiteSpace(rawResult.Key) Then
            Return Nothing
        End If

        Dim combinedKey As String = rawResult.Key
        Dim typeKey = SensorDictionary.GetTypeKeyFromCombinedKey(combinedKey)
        Dim sensorKey = SensorDictionary.GetSensorKeyFromCombinedKey(combinedKey)

        ' A full match on the combined key takes precedence over building the pair from separate
        ' type and sensor lookups.
        If TypeAndUnitAndSensorDictionary.[Default].ContainsKey(combinedKey) Then
            Return TypeAndUnitAndSensorDictionary.[Default](combinedKey)
        End If

        ' The fallback needs both halves to be known. If either one is missing, the key is logged
        ' with its raw value and Nothing is returned.
        If TypeAndUnitDictionary.[Default].ContainsKey(typeKey) AndAlso SensorDictionary.[Default].ContainsKey(sensorKey) Then
            Dim sensor = SensorDictionary.[Default](sensorKey)
            Dim typeAndUnit = TypeAndUnitDictionary.[Default](typeKey)
            Return New Tuple(Of TypeAndUnit, SensorType)(typeAndUnit, sensor)
        End If

        Log.Warn(
            String.Format(CultureInfo.InvariantCulture,
                          "Could not translate key (Sensor: {0}, Type: {1}) with value {2}.",
                          sensorKey,
                          typeKey,
                          rawResult.Value.Result.ToString()))

        Return Nothing
    End Function

End Class
