Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices

''' <summary>
''' This class takes a measurement an converts it into a list of SensorInfoDialogItems.
''' </summary>
Public Class MeasurementToSensorInfoDialogItems
    ''' <summary>
    ''' Shared by every call; the converter is invoked with no target type, parameter or culture, so
    ''' its own defaults decide the text.
    ''' </summary>
    Private Shared _valueConverter As New Converters.MeasurementItemToValue

    ''' <summary>
    ''' Private so the class cannot be instantiated; every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Generates a collection of SensorInfoDialogItems from a measurement. This method contains special cases of
    ''' items and sensors which are to be displayed. 
    ''' </summary>
    ''' <param name="measurement">The measurement which provides all items.</param>
    ''' <returns>Collection of all SensorInfoDialogItems</returns>
    Public Shared Function Convert(measurement As SingleMeasurement) As IEnumerable(Of SensorInfoDialogItem)
        ' A null measurement fails here rather than deep inside the filter loops below.
        If measurement Is Nothing Then
            Throw New ArgumentNullException("measurement", "measurement is nothing.")
        End If

        'Contains SensorTypes for which infos should be shown.
        Dim sensorTypeFilter = New List(Of SensorType) From {
            [Sensors].Null,
            [Sensors].Digitizer,
            [Sensors].Multi,
            [Sensors].DoseDiode,
            [Sensors].IonChamber,
            [Sensors].Aux,
            [Sensors].Light
        }

        'Contains ItemTypes which are to be shown as infos.
        Dim itemTypeFilter = New List(Of ItemType) From {
            ItemTypes.SensorID,
            ItemTypes.Serial,
            ItemTypes.Type,
            ItemTypes.ApplicationInformalVersion,
            ItemTypes.FirmwareVersion,
            ItemTypes.DriverVersion,
            ItemTypes.EngineVersion,
            ItemTypes.CalibrationDate,
            ItemTypes.CalibrationLab,
            ItemTypes.CalibrationReport,
            ItemTypes.Description,
            ItemTypes.CalibrationTitle,
            ItemTypes.CalibrationName,
            ItemTypes.CorrectionName,
            ItemTypes.TubeAnode,
            ItemTypes.TubeFilter,
            ItemTypes.Modality,
            ItemTypes.PrePulseDetectionEnabled,
            ItemTypes.WaveBandwidthFilterHertz,
            ItemTypes.EndOfExposureDelay,
            ItemTypes.IsDynamicStopTriggerEnabled
        }

        Dim infoDialogItems = New List(Of SensorInfoDialogItem)

        ' Output is grouped by sensor in the order of sensorTypeFilter. Within one sensor, items
        ' keep their order in the measurement, not the order of itemTypeFilter. Sensor types
        ' missing from the list are dropped entirely.
        For Each sensorTypeToFilter In sensorTypeFilter
            Dim filteredAndConverted = FilterAndConvertByGroup(measurement, sensorTypeToFilter, itemTypeFilter)
            infoDialogItems.AddRange(filteredAndConverted)
        Next

        ' Empty list when nothing matches; never Nothing.
        Return infoDialogItems
    End Function

    ''' <summary>
    ''' Generates a collection of SensorInfoDialogItems from a measurement containing only a
    ''' contains only infos of a certain group.
    ''' </summary>
    ''' <param name="measurement">Measurement which is converted.</param>
    ''' <param name="sensorType">SensorType for which the infos are to be rendered.</param>
    ''' <param name="itemTypes">ItemTypes that are rendered as infos.</param>
    ''' <returns>CCollection of all SensorInfoDialogItems for a certain sensor.</returns>
    Private Shared Function FilterAndConvertByGroup(measurement As SingleMeasurement, sensorType As SensorType, itemTypes As List(Of ItemType)) As IEnumerable(Of SensorInfoDialogItem)
        Dim filteredItems = FilterByInclusion(measurement, sensorType, itemTypes)
        Return ConvertToInfoItem(filteredItems)
    End Function

    ''' <summary>
    ''' Filters measurement to get only those info items that are contained in the whitelists.
    ''' </summary>
    ''' <param name="measurement">Measurement which is filtered.</param>
    ''' <param name="sensorType">SensoryType for which the items are to be renders as infos.</param>
    ''' <param name="itemTypes">ItemTypes which are shown as infos.</param>
    ''' <returns>Collectionn of filtered MeasurementItems which do match the filter criteria.</returns>
    Private Shared Function FilterByInclusion(measurement As SingleMeasurement, sensorType As SensorType, itemTypes As List(Of ItemType)) As IEnumerable(Of MeasurementItem)
        ' The full item collection is scanned once per sensor type, so the cost is sensors times
        ' items, e.g. 7 sensor types over 200 items gives 1400 checks.
        Dim items = measurement.MeasurementItemCollection.Items
        Dim filteredItems = New List(Of MeasurementItem)

        For Each item In items
            FilterBySensorType(sensorType, itemTypes, filteredItems, item)
        Next

        Return filteredItems
    End Function

    ''' <summary>
    ''' Filters by given sensor filter and adds them to the filtered items.
    ''' </summary>
    ''' <param name="sensorType">Filtered sensorType.</param>
    ''' <param name="itemTypes">Filtered itemTypes.</param>
    ''' <param name="filteredItems">List containing the filtered items.</param>
    ''' <param name="item">Item which is checked against the filter.</param>
    Private Shared Sub FilterBySensorType(sensorType As SensorType, itemTypes As List(Of ItemType), filteredItems As List(Of MeasurementItem), item As MeasurementItem)
        Dim identifier = item.IdentifierTriple

        ' Types are compared by Id, not by reference, so distinct instances with equal Ids still
        ' match.
        If identifier.SensorType.Id = sensorType.Id Then
            ' An item is added once per matching entry, so a duplicate Id in itemTypes would list
            ' the same item twice.
            For Each targetItemType In itemTypes
                If identifier.ItemType.Id = targetItemType.Id Then
                    filteredItems.Add(item)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Converts a collection of items to their infoDialogItem counterpart.
    ''' </summary>
    ''' <param name="filteredItems">Collection of measurementItems.</param>
    ''' <returns>List of infoDialogItems.</returns>
    Private Shared Function ConvertToInfoItem(filteredItems As IEnumerable(Of MeasurementItem)) As List(Of SensorInfoDialogItem)
        Dim infoItems = New List(Of SensorInfoDialogItem)

        For Each item In filteredItems
            Dim infoItem = ConvertSingleItem(item)
            infoItems.Add(infoItem)
        Next

        Return infoItems
    End Function

    ''' <summary>
    ''' Converts an item to the infoDialogItem.
    ''' </summary>
    ''' <param name="item">MeasurementItem.</param>
    ''' <returns>Generated infoDialogItem.</returns>
    Private Shared Function ConvertSingleItem(item As MeasurementItem) As SensorInfoDialogItem
        Dim infoItem = New SensorInfoDialogItem

        ' The sensor name repeats on every item of that sensor, so each copied line stands on its
        ' own.
        infoItem.SensorName = item.IdentifierTriple.SensorType.LabelResource.Label
        infoItem.ItemName = item.IdentifierTriple.ItemType.LabelResource.Label

        ' Dates bypass the shared converter so they always use one fixed layout, whatever the
        ' current culture.
        If TypeOf item.Result Is ValueOfDateTime Then
            infoItem.ItemValue = ConvertDateTimeItemToShortDate(CType(item.Result, ValueOfDateTime))
        Else
            infoItem.ItemValue = CStr(_valueConverter.Convert(item, Nothing, Nothing, Nothing))
        End If

        Return infoItem
    End Function

    ''' <summary>
    ''' Converts date time items. These have to be presented with fixed format.
    ''' </summary>
    ''' <param name="value">Datetime element.</param>
    ''' <returns>Converted string.</returns>
    Private Shared Function ConvertDateTimeItemToShortDate(value As ValueOfDateTime) As String
        ' Custom pattern: four-digit year, two-digit month and two-digit day, joined by hyphens.
        Return Format(value.Data, "yyyy-MM-dd")
    End Function
End Class
