' Writes the identification data of each sensor reported by a device into string measurement
' items. The shared Convert checks both arguments, builds a one-use instance holding them and runs
' one converter per sensor kind in a fixed order. Each converter skips its sensor when the record
' is absent. Otherwise it routes the record through ConvertSimpleSensor or ConvertSensor, and both
' of these call SetResult to store one value per item. Any failure after the argument checks is
' rethrown as a DigitizerException wrapping the original.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.Exceptions

Namespace Digitizer
    ''' <summary>
    ''' Converts digitizer sensor identification provided by the device 
    ''' to structure for protocol and results storing 
    ''' </summary>
    Public NotInheritable Class SensorIdentificationToMeasurementItems
        ''' <summary>
        ''' Both fields are set once by the object initializer in the shared Convert and are read by
        ''' every conversion step.
        ''' </summary>
        Private _sensors As SensorIdentification
        Private _manipulator As MeasurementManipulator

        Private Sub New()
        End Sub

        Public Shared Sub Convert(sensors As SensorIdentification, manipulator As MeasurementManipulator)
            ' These checks run before the Try in the private Convert, so null arguments surface as
            ' ArgumentNullException rather than being wrapped in DigitizerException.
            If sensors Is Nothing Then Throw New ArgumentNullException("sensors")
            If manipulator Is Nothing Then Throw New ArgumentNullException("manipulator")

            Dim conversion As New SensorIdentificationToMeasurementItems() With {._manipulator = manipulator,
                                                                                 ._sensors = sensors}
            conversion.Convert()
        End Sub

        Private Sub Convert()
            ' Items written by earlier steps stay in the measurement if a later step throws,
            ' because nothing here undoes them.
            Try
                ConvertDigitizer()
                ConvertLightSensor()
                ConvertDAPCheckPlusSensor()
                ConvertDoseDiode()
                ConvertIonChamber()
                ConvertDAPChamber()
                ConvertmA()
                ConvertMulti()
            Catch ex As Exception
                Throw New DigitizerException("Sensor info conversion failed", ex)
            End Try
        End Sub

        Private Sub ConvertDigitizer()
            ' An absent digitizer record writes no digitizer items, and the remaining sensors are
            ' still converted.
            If _sensors.DigitizerInfo Is Nothing Then
                Return
            End If

            With _sensors.DigitizerInfo
                SetResult(ItemTypes.CalibrationDate, Sensors.Digitizer, .CalDate)
                SetResult(ItemTypes.CalibrationLab, Sensors.Digitizer, .CalLab)
                SetResult(ItemTypes.CalibrationReport, Sensors.Digitizer, .CalReport)
                SetResult(ItemTypes.FirmwareVersion, Sensors.Digitizer, .FirmwareVersion)
                SetResult(ItemTypes.SensorID, Sensors.Digitizer, .TypeAndSerial)
            End With
        End Sub

        Private Sub SetResult(itemType As ItemType, sensorType As SensorType, value As String)
            ' Each item is keyed by item type, sensor type and the device type, which is always
            ' AccuGoldUsbDevice here. A second conversion of the same sensors therefore requests
            ' the same keys.
            Dim identifier As New MeasurementItemIdentifierTriple(itemType, sensorType,
                                                                  DeviceTypes.AccuGoldUsbDevice)
            Dim item = _manipulator.GetOrCreateItemWithValueType(identifier,
                                                                 GetType(ValueOfString)).Result
            ' The item is cast to ValueOfString, the value type requested above, before its string
            ' is set.
            CType(item, ValueOfString).SetData(value)
        End Sub

        Private Sub ConvertLightSensor()
            If _sensors.LightSensor Is Nothing Then
                Return
            End If

            ConvertSimpleSensor(Sensors.Light, _sensors.LightSensor)
        End Sub

        Private Sub ConvertDAPCheckPlusSensor()
            If _sensors.DAPCheckPlusSensor Is Nothing Then
                Return
            End If

            ConvertSimpleSensor(Sensors.DAPCheckPlus, _sensors.DAPCheckPlusSensor)
        End Sub

        Private Sub ConvertSimpleSensor(sensorType As SensorType, info As SimpleNativeSensor)
            ' For simple sensors, info.Type is stored both as SensorID and as Type. No lab, report
            ' or serial items are written for them.
            SetResult(ItemTypes.SensorID, sensorType, info.Type)
            SetResult(ItemTypes.Type, sensorType, info.Type)
            SetResult(ItemTypes.CalibrationDate, sensorType, info.CalDate)
            SetResult(ItemTypes.Description, sensorType, info.Descriptions)
        End Sub

        Private Sub ConvertDoseDiode()
            If _sensors.DoseDiode Is Nothing Then
                Return
            End If

            ConvertSensor(Sensors.DoseDiode, _sensors.DoseDiode)
        End Sub

        ''' <summary>
        ''' Used for sensors that carry lab, report, ID and serial fields. Unlike simple sensors, no
        ''' Type or Description item is written for them.
        ''' </summary>
        Private Sub ConvertSensor(sensorType As SensorType, info As ExtendedNativeSensor)
            SetResult(ItemTypes.CalibrationDate, sensorType, info.CalDate)
            SetResult(ItemTypes.CalibrationLab, sensorType, info.CalLab)
            SetResult(ItemTypes.CalibrationReport, sensorType, info.CalReport)
            SetResult(ItemTypes.SensorID, sensorType, info.Id)
            SetResult(ItemTypes.Serial, sensorType, info.Serial)
        End Sub

        Private Sub ConvertIonChamber()
            If _sensors.IonChamber Is Nothing Then
                Return
            End If

            ConvertSensor(Sensors.IonChamber, _sensors.IonChamber)
        End Sub

        Private Sub ConvertDAPChamber()
            If _sensors.DAPChamber Is Nothing Then
                Return
            End If

            ConvertSensor(Sensors.DAPChamber, _sensors.DAPChamber)
        End Sub

        Private Sub ConvertmA()
            If _sensors.Clamp Is Nothing Then
                Return
            End If

            ' The clamp record is stored under the mA sensor type as a simple sensor.
            ConvertSimpleSensor(Sensors.mA, _sensors.Clamp)
        End Sub

        Private Sub ConvertMulti()
            If _sensors.KV Is Nothing Then
                Return
            End If

            ' The KV record is stored under the Multi sensor type, again as a simple sensor.
            ConvertSimpleSensor(Sensors.Multi, _sensors.KV)
        End Sub
    End Class
End Namespace
