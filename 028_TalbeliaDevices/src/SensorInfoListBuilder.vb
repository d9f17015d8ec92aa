' Flattens a device's sensor identification into a dictionary of SensorInfo records keyed by
' sensor kind. The digitizer entry is always added; every other sensor kind is added only when its
' part of the identification is present. Chamber and diode sensors share ConvertSensor, which
' copies their calibration details. Light, kV, clamp and DAP check sensors share
' ConvertSimpleSensor, which keeps only a type and a date code.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer
Imports Obdedex.LogWrapper

''' <summary>
''' Static-only helper: the private constructor prevents instances.
''' </summary>
Public NotInheritable Class SensorInfoListBuilder

   Private Shared ReadOnly Log As New Logger("SensorInfoListBuilder")

   Private Sub New()

   End Sub

   ''' <summary>
   ''' Each converter adds a different key to a fresh dictionary, so Add never meets a duplicate; a
   ''' missing optional sensor just leaves its key out.
   ''' </summary>
   Public Shared Function ConvertToSensorInfoList(sensors As SensorIdentification) As IDictionary(Of Sensor, SensorInfo)
      If sensors Is Nothing Then Throw New ArgumentNullException(NameOf(sensors))

      Dim sl As New Dictionary(Of Sensor, SensorInfo)()
      ConvertDigitizerInfo(sensors, sl)
      ConvertIonChamberInfo(sensors, sl)
      ConvertDAPChamberInfo(sensors, sl)
      ConvertDoseDiodeInfo(sensors, sl)
      ConvertLightSensorInfo(sensors, sl)
      ConvertkVInfo(sensors, sl)
      ConvertClampInfo(sensors, sl)
      ConvertDoseAreaProductInfo(sensors, sl)
      Return sl
   End Function

   ''' <summary>
   ''' DigitizerInfo is read without a null check, so it must be set or the call fails; the firmware
   ''' version is stored as the description.
   ''' </summary>
   Private Shared Sub ConvertDigitizerInfo(sensors As SensorIdentification, items As Dictionary(Of Sensor, SensorInfo))
      Dim di As New SensorInfo()
      di.Type = Sensor.Digitizer
      di.Serial = sensors.DigitizerInfo.TypeAndSerial
      di.CalibrationLab = sensors.DigitizerInfo.CalLab
      di.DateCode = sensors.DigitizerInfo.CalDate
      di.Description = sensors.DigitizerInfo.FirmwareVersion

      items.Add(Sensor.Digitizer, di)
   End Sub

   Private Shared Sub ConvertIonChamberInfo(sensors As SensorIdentification, items As Dictionary(Of Sensor, SensorInfo))
      Log.Trace("Enter")

      If sensors.IonChamber Is Nothing Then
         Log.Trace("Exit: No ICH")
         Return
      End If

      ' Only Type is set here; ConvertSensor fills in the remaining fields.
      Dim info As New SensorInfo() With {.Type = Sensor.Ich}

      ConvertSensor(sensors.IonChamber, info)

      items.Add(Sensor.Ich, info)

      Log.Trace("Exit")
   End Sub

   Private Shared Sub ConvertDAPChamberInfo(sensors As SensorIdentification, items As Dictionary(Of Sensor, SensorInfo))
      Log.Trace("Enter")

      If sensors.DAPChamber Is Nothing Then
         Log.Trace("Exit: No DAP")
         Return
      End If

      Dim info As New SensorInfo() With {.Type = Sensor.DapChamber}

      ConvertSensor(sensors.DAPChamber, info)

      items.Add(Sensor.DapChamber, info)

      Log.Trace("Exit")
   End Sub

   ''' <summary>
   ''' The extended sensor's Id becomes the type label and its calibration report is copied;
   ''' Description is set to an empty string rather than left unset.
   ''' </summary>
   Private Shared Sub ConvertSensor(nativeSensor As ExtendedNativeSensor, info As SensorInfo)
      Log.Trace("Enter")

      info.Serial = nativeSensor.Serial
      info.TypeLabel = nativeSensor.Id
      info.CalibrationLab = nativeSensor.CalLab
      info.DateCode = nativeSensor.CalDate
      info.CalibrationReport = nativeSensor.CalReport
      info.Description = ""

      Log.Trace("Exit")
   End Sub

   Private Shared Sub ConvertDoseDiodeInfo(sensors As SensorIdentification, items As Dictionary(Of Sensor, SensorInfo))
      Log.Trace("Enter")

      If sensors.DoseDiode Is Nothing Then
         Log.Trace("Exit: No DD")
         Return
      End If

      Dim info As New SensorInfo() With {.Type = Sensor.DoseDiode}

      ConvertSensor(sensors.DoseDiode, info)

      items.Add(Sensor.DoseDiode, info)

      Log.Trace("Exit")
   End Sub

   Private Shared Sub ConvertLightSensorInfo(sensors As SensorIdentification, items As Dictionary(Of Sensor, SensorInfo))
      Log.Trace("Enter")

      If sensors.LightSensor Is Nothing Then
         Log.Trace("Exit: No Light Sensor")
         Return
      End If

      Dim info As New SensorInfo() With {.Type = Sensor.LightSensor}

      ConvertSimpleSensor(sensors.LightSensor, info)

      items.Add(Sensor.LightSensor, info)

      Log.Trace("Exit")
   End Sub

   ''' <summary>
   ''' Simple sensors supply no lab, report or label, so those fields are empty strings. Their Type
   ''' value is stored as the serial, and the date code joins Day and Year with a slash: Day 45 and
   ''' Year 19 give "45/19".
   ''' </summary>
   Private Shared Sub ConvertSimpleSensor(nativeSensor As SimpleNativeSensor, info As SensorInfo)
      Log.Trace("Enter")

      info.Serial = nativeSensor.Type
      info.TypeLabel = ""
      info.CalibrationLab = ""
      info.DateCode = nativeSensor.Day & "/" & nativeSensor.Year
      info.CalibrationReport = ""
      info.Description = ""

      Log.Trace("Exit")
   End Sub

   ''' <summary>
   ''' Uses the simple mapping, like the light, clamp and DAP check sensors.
   ''' </summary>
   Private Shared Sub ConvertkVInfo(sensors As SensorIdentification, items As Dictionary(Of Sensor, SensorInfo))
      Log.Trace("Enter")

      If sensors.KV Is Nothing Then
         Log.Trace("Exit: No KV")
         Return
      End If

      Dim info As New SensorInfo() With {.Type = Sensor.KV}

      ConvertSimpleSensor(sensors.KV, info)

      items.Add(Sensor.KV, info)

      Log.Trace("Exit")
   End Sub

   Private Shared Sub ConvertClampInfo(sensors As SensorIdentification, items As Dictionary(Of Sensor, SensorInfo))
      Log.Trace("Enter")

      If sensors.Clamp Is Nothing Then
         Log.Trace("Exit: No Clamp")
         Return
      End If

      Dim info As New SensorInfo() With {.Type = Sensor.Clamp}

      ConvertSimpleSensor(sensors.Clamp, info)

      items.Add(Sensor.Clamp, info)

      Log.Trace("Exit")
   End Sub

   Private Shared Sub ConvertDoseAreaProductInfo(sensors As SensorIdentification, items As Dictionary(Of Sensor, SensorInfo))
      Log.Trace("Enter")
      ' DAPCheckPlusSensor is a separate field from DAPChamber and goes under its own key, so both
      ' can appear in one result.
      If sensors.DAPCheckPlusSensor Is Nothing Then
         Log.Trace("Exit: No DAPChk+")
         Return
      End If

      Dim info As New SensorInfo() With {.Type = Sensor.DapCheckPlus}

      ConvertSimpleSensor(sensors.DAPCheckPlusSensor, info)


      items.Add(Sensor.DapCheckPlus, info)

      Log.Trace("Exit")
   End Sub
End Class
