' Turns a completed SingleMeasurement into the flat list of AdditionalInfoItem rows. Convert first
' collects the settings items that are present, in _settingsFilter order. It then walks each
' sensor in _sensorFilter and each item type in _itemsFilter, taking the first item that matches
' both. Each collected item is formatted to text and given a sensor, with a readable replacement
' for the null sensor and Multi for Modality. Its group label is "Settings" for settings items and
' otherwise the sensor's label.
Imports System.IO
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.MeasurementViewModels.Additional

  Public Class SingleMeasurementToAdditionalInfoItemsConverter

    ''' <summary>
    ''' General formatter for an item's result. ConvertMeasurementItem overrides its text for date
    ''' results and for the raw replay file.
    ''' </summary>
    Private ReadOnly _valueConverter As MeasurementItemToValue
    ''' <summary>
    ''' The order of this list fixes the order of the sensor rows in the output. Sensors.Null is
    ''' listed so that items without a real sensor appear too.
    ''' </summary>
    Private ReadOnly _sensorFilter As List(Of SensorType)
    ''' <summary>
    ''' Item types looked up for each sensor. Within one sensor, rows follow this list's order.
    ''' </summary>
    Private ReadOnly _itemsFilter As List(Of ItemType)
    ''' <summary>
    ''' Item types gathered without regard to sensor and grouped as "Settings". Convert adds them
    ''' before every sensor row.
    ''' </summary>
    Private ReadOnly _settingsFilter As List(Of ItemType)

    Public Sub New()
      _valueConverter = New MeasurementItemToValue()
      _sensorFilter = New List(Of SensorType) From {Sensors.Digitizer, Sensors.Multi, Sensors.IonChamber, Sensors.mA, Sensors.DoseDiode, Sensors.Light, Sensors.DAPCheckPlus,
                        Sensors.DAPChamber, Sensors.DLPChamber, Sensors.Dynalyzer, Sensors.System, Sensors.Null}

      _itemsFilter = New List(Of ItemType) From {ItemTypes.Description, ItemTypes.Type, ItemTypes.SensorID, ItemTypes.Serial, ItemTypes.CalibrationDate, ItemTypes.CalibrationLab, ItemTypes.CalibrationReport, ItemTypes.Modality, ItemTypes.CalibrationTitle,
                       ItemTypes.CalibrationTitleRoi1, ItemTypes.CalibrationTitleRoi2, ItemTypes.CalibrationTitleRoi3, ItemTypes.CorrectionName,
                       ItemTypes.ApplicationInformalVersion, ItemTypes.ConnectionType, ItemTypes.FirmwareVersion, ItemTypes.ProfileLibraryVersion,
                       ItemTypes.DriverVersion, ItemTypes.EngineVersion, ItemTypes.ImageVersion, ItemTypes.HardwareVersion, ItemTypes.NuggetVersion, ItemTypes.NuggetName,
                       ItemTypes.NuggetWifiMac, ItemTypes.NuggetWifiVersion, ItemTypes.NuggetControllerVersion}

      _settingsFilter = New List(Of ItemType) From {ItemTypes.MeasurementMode, ItemTypes.MeasurementProfileName, ItemTypes.TriggerLevel, ItemTypes.TriggerSensor, ItemTypes.IsICEnabled, ItemTypes.IsDDEnabled,
                      ItemTypes.IsMAEnabled, ItemTypes.PrePulseDetectionEnabled, ItemTypes.ActualEndOfExposureDelay, ItemTypes.WaveBandwidthFilterHertz, ItemTypes.IsDynamicStopTriggerEnabled, ItemTypes.IsComboModeEnabled,
                      ItemTypes.HasProfileRoi, ItemTypes.RawReanalyzeIsEnabled, ItemTypes.RawReplayIsEnabled, ItemTypes.RawReplayFile, ItemTypes.LibraryProfileLabel, ItemTypes.IsSlowRiseWaveModeEnabled}

    End Sub

    ''' <summary>
    ''' Returns an empty list for Nothing and for any state other than Completed, so callers never
    ''' receive Nothing.
    ''' </summary>
    Public Function Convert(measurement As SingleMeasurement) As IEnumerable(Of AdditionalInfoItem)
      If measurement Is Nothing Then
        Return New List(Of AdditionalInfoItem)
      End If
      If measurement.MeasurementState <> MeasurementState.Completed Then
        Return New List(Of AdditionalInfoItem)
      End If

      Dim itemsOfCompletedMeasurement As List(Of MeasurementItem) = New List(Of MeasurementItem)()
      itemsOfCompletedMeasurement.AddRange(FilterForSettingsItems(measurement))
      itemsOfCompletedMeasurement.AddRange(FilterForSensorGroupsItems(measurement))

      Return ConvertToListOfAdditionalInfoItems(itemsOfCompletedMeasurement)
    End Function

    Private Function FilterForSettingsItems(measurement As SingleMeasurement) As List(Of MeasurementItem)
      Dim filtered As List(Of MeasurementItem) = New List(Of MeasurementItem)()
      For Each expectedItem As ItemType In _settingsFilter
        If measurement.MeasurementItemCollection.ItemTypes.Contains(expectedItem) Then
          ' Only the first item of this type is taken, so a setting carried by several sensors
          ' yields one row.
          filtered.Add(measurement.MeasurementItemCollection.Items(expectedItem).First())
        End If
      Next

      Return filtered
    End Function

    Private Function FilterForSensorGroupsItems(measurement As SingleMeasurement) As List(Of MeasurementItem)
      Dim filtered As List(Of MeasurementItem) = New List(Of MeasurementItem)()
      For Each expectedSensor As SensorType In _sensorFilter
        For Each expectedItem As ItemType In _itemsFilter
          ' Any guards the First call, which would throw if nothing matched. The result has at
          ' most one row for each sensor and item type pair.
          If measurement.MeasurementItemCollection.Items.Any(
            Function(x) MatchesSensorTypeAndItemTypeFilter(x, expectedSensor, expectedItem)) Then

            filtered.Add(measurement.MeasurementItemCollection.Items.First(Function(x) MatchesSensorTypeAndItemTypeFilter(x, expectedSensor, expectedItem)))
          End If
        Next
      Next

      Return filtered
    End Function

    ''' <summary>
    ''' Both sensor and item type are compared with Equals on the item's IdentifierTriple.
    ''' </summary>
    Private Shared Function MatchesSensorTypeAndItemTypeFilter(element As MeasurementItem, sensor As SensorType, item As ItemType) As Boolean
      With element.IdentifierTriple
        Return (.SensorType.Equals(sensor) AndAlso .ItemType.Equals(item))
      End With
    End Function

    Private Function ConvertToListOfAdditionalInfoItems(filteredItems As IEnumerable(Of MeasurementItem)) As List(Of AdditionalInfoItem)
      Return filteredItems.Select(AddressOf ConvertMeasurementItem).ToList()
    End Function

    Private Function ConvertMeasurementItem(item As MeasurementItem) As AdditionalInfoItem
      ' Default text from the general converter; the checks below may replace it.
      Dim value As String = CStr(_valueConverter.Convert(item, Nothing, Nothing, Nothing))
      ' A date-time result is reduced to its yyyy-MM-dd date part, and the time of day is dropped.
      If TypeOf item.Result Is ValueOfDateTime Then
        value = ConvertDateTimeItemToShortDate(item.Result)
      End If

      ' Matched by Id. The replay file path is cut to its file name. Result is passed where a
      ' ValueOfString is expected, so it must be one at runtime, or the implicit conversion
      ' throws.
      If item.IdentifierTriple.ItemType.Id = ItemTypes.RawReplayFile.Id Then
        value = ConvertPathToFileNameItem(item.Result)
      End If

      Dim itemType As ItemType = item.IdentifierTriple.ItemType
      ' The null sensor is replaced so that the row shows the label General.
      Dim sensorType As SensorType = ConvertToReadableSensorTypeIfNullSensor(item.IdentifierTriple.SensorType)

      ' Modality is reported under the Multi sensor, whatever sensor recorded it.
      If itemType.Id = ItemTypes.Modality.Id Then
        sensorType = Sensors.Multi
      End If

      Dim group As String = sensorType.LabelResource.Label
      ' Settings rows use the fixed literal "Settings" rather than a resource label. Other rows
      ' use the sensor's label.
      If _settingsFilter.Contains(itemType) Then
        group = "Settings"
      End If

      Return New AdditionalInfoItem(group, sensorType, itemType, value)
    End Function

    Private Shared Function ConvertDateTimeItemToShortDate(value As ValueOfDateTime) As String
      Return Format(value.Data, "yyyy-MM-dd")
    End Function

    Private Shared Function ConvertPathToFileNameItem(value As ValueOfString) As String
      Return Path.GetFileName(value.Data)
    End Function

    ''' <summary>
    ''' Each call for the null sensor builds a new SensorType with a fresh Guid and its own resource
    ''' manager. That manager holds a single label, General, under the key NoCategory.
    ''' </summary>
    Private Shared Function ConvertToReadableSensorTypeIfNullSensor(sensor As SensorType) As SensorType
      If sensor.Id = Sensors.Null.Id Then
        Dim resourceManager As FixedLabelResourceManager = New FixedLabelResourceManager()
        resourceManager.AddOrSetLabel("NoCategory", "General")
        sensor = New SensorType(Guid.NewGuid(), New LabelResource("NoCategory", resourceManager))
      End If

      Return sensor
    End Function
  End Class

End Namespace
