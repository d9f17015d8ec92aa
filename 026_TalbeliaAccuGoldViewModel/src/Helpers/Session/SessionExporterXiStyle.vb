' Exports measurement items to Excel through the base exporter, writing no header row and, per
' item type, a value column that may be followed by a unit column. The constructor fills three
' per-instance lookup tables: which item types omit the unit column, and which types get custom
' value or unit producers. GetValue, GetUnit, IncludeUnitColumn and SetFormatForUnitColumn consult
' these tables and fall back to the fixed-scale converters or defaults. A start time is split into
' a date number in the value cell and its time-of-day text in the unit cell, which is formatted
' hh:mm:ss.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports Obdedex.BuildingBlocks.ExcelWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Helpers.Session
    Public Class SessionExporterXiStyle
        Inherits SessionExporterBase

        ''' <summary>
        ''' Both converters are created once per exporter and reused for every cell that has no
        ''' special producer in the tables below.
        ''' </summary>
        ReadOnly _unitConverter As MeasurementItemToFixScaleUnit = New MeasurementItemToFixScaleUnit
        ReadOnly _itemConverter As MeasurementItemToFixScaleValue = New MeasurementItemToFixScaleValue

        ''' <summary>
        ''' For these types, AdjustColumnDefinition takes the column's sensor from the measurement's
        ''' own items instead of using the base rule.
        ''' </summary>
        Private Shared ReadOnly DynamicItemTypes As IEnumerable(Of ItemType) = {
            ItemTypes.Dose,
            ItemTypes.DoseRate,
            ItemTypes.DosePerPulse,
            ItemTypes.SensorID}


        ''' <summary>
        ''' Only listed types map to False; a type missing from the table still gets a unit column
        ''' (see IncludeUnitColumn).
        ''' </summary>
        Private _hasUnitDefinition As Dictionary(Of ItemType, Boolean)
        ''' <summary>
        ''' Keyed by item type; a type absent here is converted by _itemConverter instead.
        ''' </summary>
        Private _specialValueDefinition As Dictionary(Of ItemType, Func(Of MeasurementItem, Object))
        Private _specialUnitDefinition As Dictionary(Of ItemType, Func(Of MeasurementItem, Object))

        Public Sub New(excel As IWrapExcel, messenger As IMessenger)
            Me.New(New ExcelExporter(excel), messenger)
        End Sub

        ''' <summary>
        ''' The tables are filled only after MyBase.New returns, so the overrides that read them
        ''' must not be reached during base construction.
        ''' </summary>
        Public Sub New(excelWrapper As IExportToExcel, messenger As IMessenger)
            MyBase.New(excelWrapper, messenger)
            DefineIfItemTypesHaveUnitOrNot()
            DefineSpecialValueHandling()
            DefineSpecialUnitHandline()
        End Sub

        Private Sub DefineSpecialUnitHandline()
            _specialUnitDefinition = New Dictionary(Of ItemType, Func(Of MeasurementItem, Object))
            _specialUnitDefinition.Add(ItemTypes.TotalPulseCount, AddressOf GetUnitForPulseCount)
            _specialUnitDefinition.Add(ItemTypes.StartTime, AddressOf GetUnitForStartTime)
        End Sub

        Private Sub DefineSpecialValueHandling()
            _specialValueDefinition = New Dictionary(Of ItemType, Func(Of MeasurementItem, Object))
            _specialValueDefinition.Add(ItemTypes.StartTime, AddressOf GetValueForStartTime)
        End Sub

        Private Sub DefineIfItemTypesHaveUnitOrNot()
            Dim noColumn As Boolean = False
            _hasUnitDefinition = New Dictionary(Of ItemType, Boolean)
            _hasUnitDefinition.Add(StandardItemTypes.MeasurementHierarchicalIndex, noColumn)
            _hasUnitDefinition.Add(ItemTypes.SensorID, noColumn)
            _hasUnitDefinition.Add(ItemTypes.TriggerLevel, noColumn)
            _hasUnitDefinition.Add(ItemTypes.EndOfExposureDelay, noColumn)
            _hasUnitDefinition.Add(ItemTypes.Empty, noColumn)
            _hasUnitDefinition.Add(ItemTypes.ErrorMessage, noColumn)
            _hasUnitDefinition.Add(ItemTypes.UserComment, noColumn)
        End Sub

        ''' <summary>
        ''' Registers one display format per value class, e.g. a double of 3.14159 formatted with
        ''' "0.00" reads 3.14, and an integer gets no decimals.
        ''' </summary>
        Protected Overrides Sub InitValueFormats()
            ValueFormats.Add(GetType(ValueOfDouble), "0.00")
            ValueFormats.Add(GetType(ValueOfInteger), "0")

            ValueFormats.Add(GetType(ValueOfDateTime), "yyyy-mm-dd")
        End Sub

        Protected Overrides Sub AddHeader(table As CellCollection, triples As IEnumerable(Of MeasurementItemIdentifierTriple))
            'Nothing is meant to be added here.
        End Sub

        ''' <summary>
        ''' The initial empty string is always overwritten. Start time uses GetValueForStartTime,
        ''' and every other type goes through the fixed-scale value converter with the caller's
        ''' culture.
        ''' </summary>
        Protected Overrides Function GetValue(itemType As ItemType, measurementItem As MeasurementItem, culture As CultureInfo) As Object

            Dim result As Object = ""
            If _specialValueDefinition.ContainsKey(itemType) Then
                result = _specialValueDefinition(itemType).Invoke(measurementItem)
            Else
                result = _itemConverter.Convert(measurementItem, Nothing, Nothing, culture)
            End If
            Return result
        End Function


        ''' <summary>
        ''' Unlike GetValue, the fallback conversion uses the current thread's UI culture rather
        ''' than a caller-supplied one.
        ''' </summary>
        Protected Overrides Function GetUnit(itemType As ItemType, measurementItem As MeasurementItem) As Object
            Dim result As Object = ""
            If _specialUnitDefinition.ContainsKey(itemType) Then
                result = _specialUnitDefinition(itemType).Invoke(measurementItem)
            Else
                result = _unitConverter.Convert(measurementItem, Nothing, Nothing, Thread.CurrentThread.CurrentUICulture)
            End If
            Return result
        End Function

        ''' <summary>
        ''' Types absent from _hasUnitDefinition default to True, so a new item type gets a unit
        ''' column unless it is added to that table.
        ''' </summary>
        Protected Overrides Function IncludeUnitColumn(itemType As ItemType) As Boolean
            Dim result As Boolean
            If _hasUnitDefinition.ContainsKey(itemType) Then
                result = _hasUnitDefinition(itemType)
            Else
                result = True
            End If
            Return result
        End Function

        Protected Overrides Function AdjustColumnDefinition(itemId As MeasurementItemIdentifierTriple, measurement As SingleMeasurement) As MeasurementItemIdentifierTriple
            If itemId Is Nothing Then Throw New ArgumentNullException("itemId")

            ' Only the four dynamic types are rewritten; all others keep the base behaviour.
            If DynamicItemTypes.Contains(itemId.ItemType) Then
                Return AdjustDynamicItemTypes(itemId, measurement)
            Else
                Return MyBase.AdjustColumnDefinition(itemId, measurement)
            End If
        End Function

        ''' <summary>
        ''' Returns a new triple with the same item type and device type. Only the sensor may
        ''' change, and only when the measurement holds at least one item of this type.
        ''' </summary>
        Private Shared Function AdjustDynamicItemTypes(itemId As MeasurementItemIdentifierTriple, measurement As SingleMeasurement) As MeasurementItemIdentifierTriple
            Dim itemType As ItemType = itemId.ItemType
            Dim existingItems As ReadOnlyCollection(Of MeasurementItem) = measurement.MeasurementItemCollection.Items(itemType)

            Dim sensor As SensorType = itemId.SensorType

            If existingItems.Count > 0 Then
                sensor = AdjustSensorWhenNeeded(existingItems, sensor)
            End If

            Return New MeasurementItemIdentifierTriple(itemType, sensor, itemId.DeviceType)
        End Function

        ''' <summary>
        ''' With exactly one item, that item's sensor wins. With several, the first present in the
        ''' order IonChamber, Multi, DoseDiode wins, and otherwise the original sensor stays.
        ''' Example: items from Multi and DoseDiode give Multi. The count is of items, not distinct
        ''' sensors, so two DoseDiode items reach the DoseDiode branch.
        ''' </summary>
        Private Shared Function AdjustSensorWhenNeeded(availableItemsInMeasurement As ReadOnlyCollection(Of MeasurementItem), originalSensor As SensorType) As SensorType
            Dim result As SensorType = originalSensor
            Dim availables As IEnumerable(Of SensorType) = availableItemsInMeasurement.Select(Function(p) p.IdentifierTriple.SensorType)
            If availables.Count > 0 Then
                If availables.Count = 1 Then
                    result = availables.First
                ElseIf availables.Contains(Sensors.IonChamber) Then
                    result = Sensors.IonChamber
                ElseIf availables.Contains(Sensors.Multi) Then
                    result = Sensors.Multi
                ElseIf availables.Contains(Sensors.DoseDiode) Then
                    result = Sensors.DoseDiode
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' The cast throws unless Result is a ValueOfDateTime. Dropping the time of day leaves a
        ''' whole-number OLE Automation date that Excel shows as a date; the time part goes to the
        ''' unit cell instead.
        ''' </summary>
        Private Function GetValueForStartTime(measurementItem As MeasurementItem) As Object
            Dim result As DateTime = CType(measurementItem.Result, Values.ValueOfDateTime).Data
            result = result.Date
            Return result.ToOADate
        End Function

        ''' <summary>
        ''' Produces TimeSpan text such as "14:05:30", with fractional seconds when present; it
        ''' fills the unit cell paired with the start date.
        ''' </summary>
        Private Function GetUnitForStartTime(measurementItem As MeasurementItem) As Object
            Dim result As TimeSpan = CType(measurementItem.Result, ValueOfDateTime).Data.TimeOfDay
            Return result.ToString
        End Function

        ''' <summary>
        ''' Constant label, independent of the item's value.
        ''' </summary>
        Private Function GetUnitForPulseCount(measurementItem As MeasurementItem) As Object
            Return "pulse"
        End Function

        ''' <summary>
        ''' Adds at most one format per call: hh:mm:ss for the start time's unit cell, the text
        ''' format "@" for any other type with a unit column, and nothing otherwise. The type test
        ''' uses reference identity, and the catch rethrows unchanged.
        ''' </summary>
        Protected Overrides Sub SetFormatForUnitColumn(formats As System.Collections.ObjectModel.Collection(Of String), itemType As ItemType)
            Try
                If formats Is Nothing Then Throw New ArgumentNullException("formats")

                If itemType Is ItemTypes.StartTime Then
                    formats.Add("hh:mm:ss")
                ElseIf IncludeUnitColumn(itemType) Then
                    formats.Add("@")
                End If
            Catch ex As Exception
                Throw
            End Try
        End Sub

    End Class
End Namespace
