' Turns one measurement into a four-column table of sensor, type, value and unit, with a header
' row first. Three public entry points choose the rows: the items of a viewing profile grouped by
' the fixed sensor order, a fixed basic list of items, or every non-wave item the measurement
' holds. Each row comes from AddMeasurementItem when the measurement contains the item, or from
' AddEmptyMeasurementItem otherwise, which leaves value and unit blank. Values and units are
' formatted by the shared converters, and numeric text is turned back into a Double or an Integer
' when the result type allows it.
Imports Obdedex.BuildingBlocks.ExcelWrapper
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Helpers.Session
    Public NotInheritable Class MeasurementToTableConverter
        ''' <summary>
        ''' The value converter is called with the thread's CurrentCulture, while the unit converter
        ''' is called with its CurrentUICulture.
        ''' </summary>
        Private Shared ReadOnly _itemConverter As New MeasurementItemToFixScaleValue()
        Private Shared ReadOnly _unitConverter As New MeasurementItemToFixScaleUnit()

        ''' <summary>
        ''' Sets the order of the sensor groups in ConvertProfile and ConvertAll, and those methods
        ''' output no items for a sensor type missing from this list.
        ''' </summary>
        Private Shared ReadOnly _sensorOrder As New List(Of SensorType) From {
            Sensors.Digitizer,
            Sensors.Null,
            Sensors.Multi,
            Sensors.IonChamber,
            Sensors.DAPChamber,
            Sensors.DLPChamber,
            Sensors.DoseDiode,
            Sensors.mA,
            Sensors.DAPCheckPlus,
            Sensors.Dynalyzer,
            Sensors.System
        }

        ''' <summary>
        ''' ConvertBasic writes one row for each triple, in this order, whether or not the
        ''' measurement contains it.
        ''' </summary>
        Private Shared ReadOnly _basicResults As New List(Of MeasurementItemIdentifierTriple) From {
            New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.ErrorMessage, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.CalibrationTitle, Sensors.Multi, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.CalibrationTitleRoi1, Sensors.Multi, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.CalibrationTitleRoi2, Sensors.Multi, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.CalibrationTitleRoi3, Sensors.Multi, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceTypes.AccuGoldUsbDevice),
            New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceTypes.AccuGoldUsbDevice)
        }

        ''' <summary>
        ''' The private constructor stops callers from creating instances, so the class is used only
        ''' through its Shared functions.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Within each sensor group, only the first row names the sensor. Digitizer rows get the
        ''' short label here because includeDigitizerLabel is passed as False.
        ''' </summary>
        Public Shared Function ConvertProfile(measurement As SingleMeasurement, profile As ViewingProfile) _
            As ICellCollection

            Dim table = New CellCollection()
            AddTableHeader(table)
            For Each sensor In _sensorOrder
                AddSensorRecords(measurement, profile, table, sensor)
            Next

            Return table
        End Function

        ''' <summary>
        ''' Every row gets includeSensor True, so each row repeats its sensor name, and Digitizer
        ''' rows show the full label instead of the short one.
        ''' </summary>
        Public Shared Function ConvertBasic(measurement As SingleMeasurement) As ICellCollection
            Dim table = New CellCollection()
            AddTableHeader(table)

            For Each item In _basicResults
                ' The Contains check comes before the indexer, so a triple that the measurement
                ' lacks yields a row with only sensor and type.
                If (measurement.MeasurementItemCollection.Contains(item)) Then
                    Dim item1 = measurement.MeasurementItemCollection(item)
                    AddMeasurementItem(table, item1, True, True)
                Else
                    AddEmptyMeasurementItem(table, item, True, True)
                End If
            Next

            Return table
        End Function

        Public Shared Function ConvertAll(measurment As SingleMeasurement) As ICellCollection
            Dim table = New CellCollection()
            AddTableHeader(table)

            '-- results
            For Each sensorType In _sensorOrder
                ' Leaves out Wave-category items and sorts the rest of each sensor's items by item
                ' type label. Items whose sensor is not in _sensorOrder never appear.
                Dim items = measurment.MeasurementItemCollection _
                    .Where(Function(item) item.IdentifierTriple.SensorType.Equals(sensorType) _
                        AndAlso Not item.IdentifierTriple.ItemType.Category.Equals(StandardItemTypeCategories.Wave)) _
                    .OrderBy(Function(item) item.IdentifierTriple.ItemType.LabelResource.Label) _
                     .Select(Function(item) item)
                For Each item As MeasurementItem In items
                    AddMeasurementItem(table, item, True, True)
                Next
            Next

            Return table
        End Function

        Private Shared Sub AddMeasurementItem(table As CellCollection, item As MeasurementItem,
                                              includeSensor As Boolean, includeDigitizerLabel As Boolean)

            ' The sensor cell holds the short label, the full label for the Digitizer when
            ' includeDigitizerLabel is set, or Nothing when includeSensor is False, which leaves
            ' the cell blank.
            Dim sensor = item.IdentifierTriple.SensorType.LabelResource.LabelShort
            If item.IdentifierTriple.SensorType.Equals(Sensors.Digitizer) Then
                If includeDigitizerLabel Then
                    sensor = item.IdentifierTriple.SensorType.LabelResource.Label
                End If
            End If

            If Not includeSensor Then
                sensor = Nothing
            End If

            Dim type = GetItemTypeLabel(item.IdentifierTriple)

            Dim value As Object = ""
            value = GetValue(item)
            ' The converter returns text, and the runtime type of item.Result decides whether that
            ' text is turned back into a number so the cell holds a numeric value.
            value = TryToParseNumberFromString(value, item.Result.GetType())

            Dim unit = GetUnit(item)

            Dim tableValues = New List(Of Object) From {sensor, type, value, unit}
            table.Add(tableValues)
        End Sub

        Private Shared Function GetValue(measurementItem As MeasurementItem) As String
            Return CStr(_itemConverter.Convert(measurementItem, Nothing, Nothing, System.Threading.Thread.CurrentThread.CurrentCulture))
        End Function

        ''' <summary>
        ''' Returns a Double or an Integer only when parsing succeeds, and otherwise returns the
        ''' input unchanged. For example, "12.5" with ValueOfDouble becomes 12.5, while non-numeric
        ''' text stays a string. Null, empty or whitespace input is returned as it is. TryParse uses
        ''' the current culture, the same culture GetValue formats with.
        ''' </summary>
        Private Shared Function TryToParseNumberFromString(value As Object, valueType As Type) As Object
            If (String.IsNullOrWhiteSpace(CStr(value))) Then Return value
            If valueType Is GetType(ValueOfDouble) Then
                Dim d As Double = 0
                If Double.TryParse(CStr(value), d) Then
                    value = d
                End If
            ElseIf valueType Is GetType(ValueOfInteger) Then
                Dim i As Integer = 0
                If Integer.TryParse(CStr(value), i) Then
                    value = i
                End If
            ElseIf valueType Is GetType(ValueOfString) Then
                ' Line breaks and tabs become spaces so the value stays on one line in its cell.
                ' CRLF pairs are replaced before single CR or LF, so each pair gives one space
                ' instead of two.
                value = CStr(value).Replace(vbNewLine, " ").Replace(vbCrLf, " ").Replace(vbCr, " ") _
                    .Replace(vbLf, " ").Replace(vbTab, " ").Trim()
            End If
            Return value
        End Function

        Private Shared Function GetUnit(measurementItem As MeasurementItem) As String
            Return CStr(_unitConverter.Convert(measurementItem, Nothing, Nothing, System.Threading.Thread.CurrentThread.CurrentUICulture))
        End Function

        Private Shared Sub AddTableHeader(table As CellCollection)
            ' The column order here must match the four-element row lists built in
            ' AddMeasurementItem and AddEmptyMeasurementItem.
            table.Add(New List(Of Object) From {"Sensor", "Type", "Value", "Unit"})
        End Sub


        Private Shared Sub AddSensorRecords(measurement As SingleMeasurement, profile As ViewingProfile,
                                            table As CellCollection, sensorType As SensorType)

            Dim filtredItems = FilterForSensor(profile, sensorType)
            ' Only the first row of the group carries the sensor name. For example, if IonChamber
            ' has Dose and DoseRate in the profile, the first row by label names the sensor and
            ' the next has Nothing. A sensor with no matching profile items adds no rows.
            Dim includeSensorRecord = True
            For Each itemTriple In filtredItems
                If (measurement.MeasurementItemCollection.Contains(itemTriple)) Then
                    Dim item = measurement.MeasurementItemCollection(itemTriple)
                    AddMeasurementItem(table, item, includeSensorRecord, False)
                Else
                    AddEmptyMeasurementItem(table, itemTriple, includeSensorRecord, False)
                End If
                includeSensorRecord = False
            Next
        End Sub

        Private Shared Function FilterForSensor(profile As ViewingProfile, sensorType As SensorType) _
            As IOrderedEnumerable(Of MeasurementItemIdentifierTriple)

            ' Leaves out placeholder items of type Empty and sorts the rest by the same item type
            ' label that the Type column shows.
            Return profile.Items.Where(Function(itemTriple) itemTriple.SensorType.Equals(sensorType) AndAlso
                                           Not itemTriple.ItemType.Equals(ItemTypes.Empty)).OrderBy(
                Function(itemTriple) GetItemTypeLabel(itemTriple))
        End Function

        Private Shared Sub AddEmptyMeasurementItem(table As CellCollection, identifier As MeasurementItemIdentifierTriple,
                                                   includeSensor As Boolean, includeDigitizerLabel As Boolean)

            ' Uses the same rules for the sensor cell as AddMeasurementItem, so empty rows line up
            ' with filled rows in the same group.
            Dim sensor = identifier.SensorType.LabelResource.LabelShort
            If identifier.SensorType.Equals(Sensors.Digitizer) Then
                If includeDigitizerLabel Then
                    sensor = identifier.SensorType.LabelResource.Label
                End If
            End If

            If Not includeSensor Then
                sensor = Nothing
            End If

            Dim type = GetItemTypeLabel(identifier)

            ' Value and unit stay Nothing, which gives blank cells rather than converter output
            ' for an item the measurement lacks.
            Dim value As Object = Nothing
            Dim unit As Object = Nothing

            Dim tableValues = New List(Of Object) From {sensor, type, value, unit}
            table.Add(tableValues)
        End Sub

        Private Shared Function GetItemTypeLabel(itemTriple As MeasurementItemIdentifierTriple) As String
            ' This label fills the Type column and is also the sort key in FilterForSensor.
            Return itemTriple.ItemType.LabelResource.Label
        End Function
    End Class
End Namespace
