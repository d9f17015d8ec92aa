' Turns a batch of raw device results, keyed by combined type and sensor strings, into items of
' the current measurement, and then derives error texts and health from that batch. UpdateResults
' first resolves each key through the base class and writes a value for each one it resolves. It
' then runs the error passes in a fixed order: general flag, item-type texts, item-type wave
' warnings, and item-and-sensor texts. Shared lookup dictionaries are held in lists whose position
' is the ROI index handed to SetErrorMessage, so index 0 feeds the general error item and 1–3 feed
' the ROI-specific ones.
Imports Obdedex.MeasurementFramework.Factories
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Astatine.Yukon.ErrorHandling

''' <summary>
''' Class which takes care that all results coming from the Accugold roots in a <see cref="SingleMeasurement"/> item
''' </summary>
Public Class MeasurementResultTranslator
    Inherits MeasurementResultTranslatorBase

    Public Const IdentifierId As String = "DgId"
    ''' <summary>
    ''' Only the presence of this key in the raw results matters, not its value; it marks the whole
    ''' measurement as failed.
    ''' </summary>
    Public Const HasErrorId As String = "DgHasError"

#Region "Fields"
    Private Shared ReadOnly _itemTypeErrorTextDictionary As ItemTypeErrorTextDictionary = ItemTypeErrorTextDictionary.BuildDefault
    Private Shared ReadOnly _itemTypeErrorTextDictionaryRoi1 As ItemTypeErrorTextDictionary = ItemTypeErrorTextDictionary.BuildDefaultRoi1
    Private Shared ReadOnly _itemTypeErrorTextDictionaryRoi2 As ItemTypeErrorTextDictionary = ItemTypeErrorTextDictionary.BuildDefaultRoi2
    Private Shared ReadOnly _itemTypeErrorTextDictionaryRoi3 As ItemTypeErrorTextDictionary = ItemTypeErrorTextDictionary.BuildDefaultRoi3
    ''' <summary>
    ''' The list order is significant: the position of each dictionary is the ROI index (0 general,
    ''' 1–3 ROI) used when its texts are written.
    ''' </summary>
    Private Shared ReadOnly _itemTypeErrorTextDictionaries As List(Of ItemTypeErrorTextDictionary) =
            New List(Of ItemTypeErrorTextDictionary) From {
                _itemTypeErrorTextDictionary,
                _itemTypeErrorTextDictionaryRoi1,
                _itemTypeErrorTextDictionaryRoi2,
                _itemTypeErrorTextDictionaryRoi3
            }
    ''' <summary>
    ''' This is a single dictionary with no ROI split. Its texts go to the wave warning item, not to
    ''' an error item.
    ''' </summary>
    Private Shared ReadOnly _itemTypeWaveErrorTextDictionary _
            As ItemTypeWaveErrorTextDictionary = ItemTypeWaveErrorTextDictionary.BuildDefault
    Private Shared ReadOnly _
        _itemAndSensorTypeErrorTextDictionary As ItemAndSensorTypeErrorTextDictionary =
            ItemAndSensorTypeErrorTextDictionary.BuildDefault
    Private Shared ReadOnly _itemAndSensorTypeErrorTextDictionaryRoi1 _
            As ItemAndSensorTypeErrorTextDictionary = ItemAndSensorTypeErrorTextDictionary.BuildDefaultRoi1
    Private Shared ReadOnly _itemAndSensorTypeErrorTextDictionaryRoi2 _
            As ItemAndSensorTypeErrorTextDictionary = ItemAndSensorTypeErrorTextDictionary.BuildDefaultRoi2
    Private Shared ReadOnly _itemAndSensorTypeErrorTextDictionaryRoi3 _
            As ItemAndSensorTypeErrorTextDictionary = ItemAndSensorTypeErrorTextDictionary.BuildDefaultRoi3
    ''' <summary>
    ''' This list is ordered like _itemTypeErrorTextDictionaries, so the same index pairs the
    ''' generic and sensor-specific dictionaries of one ROI.
    ''' </summary>
    Private Shared ReadOnly _
        _itemAndSensorTypeErrorTextDictionaries As List(Of ItemAndSensorTypeErrorTextDictionary) =
            New List(Of ItemAndSensorTypeErrorTextDictionary) From {
                _itemAndSensorTypeErrorTextDictionary,
                _itemAndSensorTypeErrorTextDictionaryRoi1,
                _itemAndSensorTypeErrorTextDictionaryRoi2,
                _itemAndSensorTypeErrorTextDictionaryRoi3
            }
#End Region

    Sub New(currentMeasurement As SingleMeasurement)
        MyBase.New(currentMeasurement)
    End Sub

    ''' <summary>
    ''' All values are written before any error handling, so the Contains checks in the error passes
    ''' see the items created by this same batch.
    ''' </summary>
    Public Sub UpdateResults(rawResults As IDictionary(Of String, MeasurementRawResult))
        If rawResults Is Nothing Then
            Throw New ArgumentNullException(NameOf(rawResults))
        End If
        For Each rawResult In rawResults
            UpdateOneResult(rawResult)
        Next
        SetErrorMessagesOnError(rawResults)
    End Sub

#Region "Error handling"

    Private Sub SetErrorMessagesOnError(rawResults As IDictionary(Of String, MeasurementRawResult))
        ' Without the error flag, the general error item is removed and health is reset to Healthy
        ' before the later passes may set Errors again. The ROI error items are not removed here.
        If Not rawResults.ContainsKey(HasErrorId) Then
            ClearMeasurementError()
        End If
        ' The general text is written first so that it heads the ROI 0 message. Later texts are
        ' appended by SetErrorMessage unless they are already contained.
        SetGeneralErrorMessage(rawResults)
        SetItemTypeSpecificErrorMessage()
        SetItemTypeSpecificWaveErrorMessage()
        SetItemAndSensorTypeSpecificErrorMessage()
    End Sub

    ''' <summary>
    ''' Applies the most specific texts. For each ROI dictionary and each (item type, sensor) key
    ''' whose item type is present, every item of that type on that sensor adds the text to that
    ''' ROI's message. Unlike the item-type pass, this pass does not change health.
    ''' </summary>
    Private Sub SetItemAndSensorTypeSpecificErrorMessage()
        For dictToUseIndex = 0 To _itemAndSensorTypeErrorTextDictionaries.Count - 1
            For Each itemAndSensorTypeErrorTextKeyValuePair In _itemAndSensorTypeErrorTextDictionaries(dictToUseIndex)
                If Measurement.MeasurementItemCollection.Contains(itemAndSensorTypeErrorTextKeyValuePair.Key.Item1) Then
                    For Each _
                        measurementItem _
                        In Measurement.MeasurementItemCollection.Items(itemAndSensorTypeErrorTextKeyValuePair.Key.Item1)
                        If measurementItem.IdentifierTriple.SensorType.Equals(itemAndSensorTypeErrorTextKeyValuePair.Key.
                            Item2) Then
                            ' The text is requested once per matching item, but
                            ' CombineErrorMessage drops text that is already present, so
                            ' duplicates collapse.
                            SetErrorMessage(itemAndSensorTypeErrorTextKeyValuePair.Value, dictToUseIndex)
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' For each ROI dictionary, any listed item type present in the measurement yields its generic
    ''' text, but only for items that have no sensor-specific entry in the matching ROI dictionary.
    ''' </summary>
    Private Sub SetItemTypeSpecificErrorMessage()
        For dictToUseIndex = 0 To _itemTypeErrorTextDictionaries.Count - 1
            For Each itemTypeErrorTextKeyValuePair In _itemTypeErrorTextDictionaries(dictToUseIndex)
                If Measurement.MeasurementItemCollection.Contains(itemTypeErrorTextKeyValuePair.Key) Then
                    OnlySetErrorIfNoItemAndSensorTypeSpecificErrorIsAvailable(itemTypeErrorTextKeyValuePair.Key,
                                                                              itemTypeErrorTextKeyValuePair.Value,
                                                                              dictToUseIndex,
                                                                              _itemAndSensorTypeErrorTextDictionaries(
                                                                                  dictToUseIndex))
                    ' Health becomes Errors whenever the item type is present, even if every item
                    ' of that type was covered by a sensor-specific text and no generic text was
                    ' written.
                    Manipulator.SetHealth(MeasurementHealth.Errors)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Example: if ROI 1 has a specific text for (type T, sensor A), an item of T on sensor A gets
    ''' no generic text here, while an item of T on sensor B does.
    ''' </summary>
    Private Sub OnlySetErrorIfNoItemAndSensorTypeSpecificErrorIsAvailable(itemType As ItemType,
                                                                          errorText As String,
                                                                          roiIndex As Integer,
                                                                          dict As ItemAndSensorTypeErrorTextDictionary)

        For Each measurementItem In Measurement.MeasurementItemCollection.Items(itemType)
            If Not dict.ContainsKey((itemType, measurementItem.IdentifierTriple.SensorType)) Then
                SetErrorMessage(errorText, roiIndex)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each listed item type that is present writes its text to the single wave warning item and
    ''' sets health to Errors. SetWaveErrorMessage passes the text as is and does not combine it
    ''' with an earlier one.
    ''' </summary>
    Private Sub SetItemTypeSpecificWaveErrorMessage()
        For Each itemTypeWaveErrorTextKeyValuePair In _itemTypeWaveErrorTextDictionary
            If Measurement.MeasurementItemCollection.Contains(itemTypeWaveErrorTextKeyValuePair.Key) Then
                SetWaveErrorMessage(itemTypeWaveErrorTextKeyValuePair.Value)
                Manipulator.SetHealth(MeasurementHealth.Errors)
            End If
        Next
    End Sub

    ''' <summary>
    ''' With the flag, health becomes Errors and a generic unknown-error text goes to ROI 0. Without
    ''' it, health is only raised from Unknown to Healthy, and any other state is left as it is.
    ''' </summary>
    Private Sub SetGeneralErrorMessage(rawResults As IDictionary(Of String, MeasurementRawResult))
        If rawResults.ContainsKey(HasErrorId) Then
            Manipulator.SetHealth(MeasurementHealth.Errors)
            SetErrorMessage(My.Resources.DeviceStrings.MeasurementErrorUnknown, 0)
        ElseIf Measurement.MeasurementHealth = MeasurementHealth.Unknown Then
            Manipulator.SetHealth(MeasurementHealth.Healthy)
        End If
    End Sub
#End Region

#Region "Value setting"

    ''' <summary>
    ''' A key that cannot be resolved (GetItemTypeAndSensorType returns Nothing) is skipped, so one
    ''' unknown key does not stop the rest of the batch.
    ''' </summary>
    Private Sub UpdateOneResult(rawResult As KeyValuePair(Of String, MeasurementRawResult))
        Dim itemTypeAndSensorType = GetItemTypeAndSensorType(rawResult)
        If itemTypeAndSensorType Is Nothing Then
            Return
        End If
        UpdateOneResult(itemTypeAndSensorType, rawResult.Value)
    End Sub

    Private Sub UpdateOneResult(itemTypeAndSensorType As Tuple(Of TypeAndUnit, SensorType),
                                rawValue As MeasurementRawResult)

        Dim itemType = itemTypeAndSensorType.Item1.ItemType
        Dim sensorType = itemTypeAndSensorType.Item2
        ' The TypeAndUnit converts the raw result into the typed item value. The item is stored
        ' under the base class's fixed device type.
        Dim itemValue = itemTypeAndSensorType.Item1.GetValue(rawValue.Result)

        Manipulator.GetOrCreateItemWithValue(itemType, sensorType, DeviceType, itemValue)
    End Sub
#End Region

End Class
