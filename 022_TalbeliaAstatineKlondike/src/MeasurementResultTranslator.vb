' Turns a dictionary of raw measurement results into values on the current measurement model, then
' decides the measurement's health and error texts. UpdateResults first maps each entry through
' GetItemTypeAndSensorType and, for entries that yield a mapping, converts the raw value and
' stores it via Manipulator. Only after all values are stored does the error pass run, because the
' item-type checks look at which items the measurement now contains. Error texts come from three
' shared default tables: per item type, per item type for waves, and per item and sensor type,
' where the more specific text replaces the item-type text for that item.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units

Imports Talbelia.Astatine.Klondike.ErrorHandling

''' <summary>
''' Hinter diesem Objekt verbirgt sich die Logik, welche die Rohdaten der Messung in die Once-Daten, das heisst
''' die Daten, die von Datalink zu den Pages gesendet werden, transferiert.
''' </summary>
''' <remarks></remarks>
Public Class MeasurementResultTranslator
    Inherits MeasurementResultTranslatorBase

    Public Sub New(currentMeasurement As SingleMeasurement)
        MyBase.New(currentMeasurement)
    End Sub


    ''' <summary>
    ''' Setzt die Messergebnisse auf dem Modell.
    ''' </summary>
    ''' <param name="rawResults">Die Messergebnisse. Der Index ist die ID der Daten.</param>
    ''' <remarks>
    ''' Wenn das Messergebnis nicht für uns bestimmt ist, wird es einfach ignoriert.
    ''' </remarks>
    Public Sub UpdateResults(rawResults As IDictionary(Of String, MeasurementRawResult))

        If rawResults Is Nothing Then
            Throw New ArgumentNullException(NameOf(rawResults))
        End If

        For Each oneResult In rawResults
            UpdateOneResult(oneResult)
        Next

        SetErrorMessagesOnError(rawResults)
    End Sub


    Private Sub SetErrorMessagesOnError(rawResults As IDictionary(Of String, MeasurementRawResult))

        ' The error state is cleared only when the results carry no HasErrorId entry; with one,
        ' the earlier error is kept and SetGeneralErrorMessage then sets the unknown-error text.
        If Not rawResults.ContainsKey(HasErrorId) Then
            ClearMeasurementError()
        End If

        SetGeneralErrorMessage(rawResults)
        SetItemTypeSpecificErrorMessage()
        SetItemTypeSpecificWaveErrorMessage()

        SetItemAndSensorTypeSpecificErrorMessage()
    End Sub

    Private Sub SetItemAndSensorTypeSpecificErrorMessage()
        ' SetErrorMessage is called once for every item in the measurement whose item type and
        ' sensor type both match the key.
        For Each kvp As KeyValuePair(Of (itemType As ItemType, sensorType As SensorType), String) In _
                _itemAndSensorTypeErrorTextDictionary
            If Measurement.MeasurementItemCollection.Contains(kvp.Key.itemType) Then
                For Each item In Measurement.MeasurementItemCollection(kvp.Key.itemType)
                    If item.IdentifierTriple.SensorType.Equals(kvp.Key.sensorType) Then
                        SetErrorMessage(kvp.Value)
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub SetItemTypeSpecificErrorMessage()
        For Each kvp In _itemTypeErrorTextDictionary
            If Measurement.MeasurementItemCollection.Contains(kvp.Key) Then
                OnlySetErrorIfNoItemAndSensorTypeSpecificErrorIsAvailable(kvp.Key, kvp.Value)
                ' Health becomes Unreliable for any item type present in the table, even when
                ' every item of that type had a sensor-specific text and no item-type text was
                ' set.
                Manipulator.SetHealth(MeasurementHealth.Unreliable)
            End If
        Next
    End Sub

    Private Sub OnlySetErrorIfNoItemAndSensorTypeSpecificErrorIsAvailable(itemType As ItemType, errorText As String)

        ' Example: items of this type with sensors A and B, and only (type, A) in the specific
        ' table: the item-type text is set for the B item alone, while the A item gets its text in
        ' SetItemAndSensorTypeSpecificErrorMessage.
        For Each measurementItem As MeasurementItem In Measurement.MeasurementItemCollection(itemType)
            Dim hasSpecificErrorText = _itemAndSensorTypeErrorTextDictionary.ContainsKey(
                (itemType, measurementItem.IdentifierTriple.SensorType))
            If Not hasSpecificErrorText Then
                SetErrorMessage(errorText)
            End If
        Next
    End Sub


    Private Sub SetItemTypeSpecificWaveErrorMessage()
        For Each kvp In _itemTypeWaveErrorTextDictionary
            If Measurement.MeasurementItemCollection.Contains(kvp.Key) Then
                ' Wave texts go through their own setter and have no sensor-specific override.
                SetWaveErrorMessage(kvp.Value)
                Manipulator.SetHealth(MeasurementHealth.Unreliable)
            End If
        Next
    End Sub

    Private Sub SetGeneralErrorMessage(rawResults As IDictionary(Of String, MeasurementRawResult))
        If rawResults.ContainsKey(HasErrorId) Then
            Manipulator.SetHealth(MeasurementHealth.Unreliable)
            SetErrorMessage(My.Resources.DeviceStrings.MeasurementErrorUnknown)
        Else
            ' Without an error entry, health becomes Ok only if nothing has set it yet. Because
            ' this runs before the item-type checks, they can still turn that Ok into Unreliable.
            If Measurement.MeasurementHealth = MeasurementHealth.Unset Then
                Manipulator.SetHealth(MeasurementHealth.Ok)
            End If
        End If
    End Sub


    Private Sub UpdateOneResult(rawResult As KeyValuePair(Of String, MeasurementRawResult))
        Dim itemTypeAndSensorType = GetItemTypeAndSensorType(rawResult)

        ' A Nothing mapping means the entry produces no value; it can still matter to the error
        ' pass through its key.
        If itemTypeAndSensorType IsNot Nothing Then
            UpdateOneResult(itemTypeAndSensorType, rawResult.Value)
        End If
    End Sub


    Private Sub UpdateOneResult(itemTypeAndSensorType As Tuple(Of TypeAndUnit, SensorType), rawValue As MeasurementRawResult)
        Dim itemType = itemTypeAndSensorType.Item1.ItemType
        Dim sensorType = itemTypeAndSensorType.Item2

        ' GetValue of the TypeAndUnit converts the untyped Result into a model value; item type,
        ' sensor type and DeviceType then select or create the item that receives it.
        Dim value As ValueBase = itemTypeAndSensorType.Item1.GetValue(rawValue.Result)

        Manipulator.GetOrCreateItemWithValue(itemType, sensorType, DeviceType, value)
    End Sub

    ''' <summary>
    ''' Lokalisierte TExte für Fehlermeldungen, abhängig vom ItemType
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly _itemTypeErrorTextDictionary As ItemTypeErrorTextDictionary =
        ItemTypeErrorTextDictionary.BuildDefault()

    Private Shared ReadOnly _itemTypeWaveErrorTextDictionary As ItemTypeWaveErrorTextDictionary =
        ItemTypeWaveErrorTextDictionary.BuildDefault()

    Private Shared ReadOnly _itemAndSensorTypeErrorTextDictionary As ItemAndSensorTypeErrorTextDictionary =
        ItemAndSensorTypeErrorTextDictionary.BuildDefault()

    Public Const IdentifierId As String = "DgId"
    ''' <summary>
    ''' HasErrorId is only tested as a key: its presence, not its value, marks the measurement as
    ''' failed.
    ''' </summary>
    Public Const HasErrorId As String = "DgHasError"

End Class
