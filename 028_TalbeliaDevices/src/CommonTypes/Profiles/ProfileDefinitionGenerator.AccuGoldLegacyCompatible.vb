' Builds one fixed viewing profile that lists which measurement items to show, each named by an
' item type, a sensor and a device type. A new ViewingProfileData is created with a constant name
' and Guid, and entries are appended to its Items in source order. Entries are grouped by sensor,
' and every entry after the first uses the class's shared _deviceType. The finished data is then
' wrapped in a ViewingProfile. Two private Add overloads build the same kind of triple and append
' it to a given profile's Items.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
Partial Public NotInheritable Class ProfileDefinitionGenerator


    ''' <summary>
    ''' Creates the viewing profile that was almost always returned before AG3
    ''' </summary>
    ''' <remarks>
    ''' Needed for backward compatibility
    ''' </remarks>
    Public Shared Function CreateAccuGoldLegacyCompatibleProfile() As ViewingProfile
        ' Each call makes a fresh ViewingProfileData, but the name and the parsed Guid literal
        ' never change, so every profile this method returns carries the same identity.
        Dim data = New ViewingProfileData("AG2 Compatible", Guid.Parse("FAEBBAF4-91CE-4385-9AFD-674B3C0E7A91"))
        ' Inside this block every .Add appends to data.Items, so the order of the lines below is
        ' the order of the entries.
        With data.Items
            ' This is the only entry built from the framework's standard types, with an empty
            ' sensor and an empty device type. Every later entry uses the item types, sensors and
            ' _deviceType of this class instead.
            .Add(New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))
            ' Timing items are tied to the Digitizer sensor, not to the sensor that measured the
            ' exposure.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
            ' The same item type can appear more than once with different sensors. For example,
            ' Dose is listed here for Multi and again below for IonChamber and DoseDiode, and each
            ' pairing is its own entry.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
            ' UserComment and Modality (below) use Sensors.Null, so they belong to no physical
            ' sensor.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.ConnectionType, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseCount, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseDutyCylce, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRepetitionPeriod, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PrePulseDuration, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerSensor, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CalibrationTitle, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Modality, Sensors.Null, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, _deviceType))

            ' These derived values for the Multi sensor include cross-sensor ratios toward the
            ' dose diode and the ion chamber. The ion chamber and dose diode groups below each
            ' hold the matching reverse ratios.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerTotalDose, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioAgmsByDD, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioAgmsByIC, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, _deviceType))

            ' This is the ion chamber group. AirPressure at its end is paired with the Digitizer,
            ' not the ion chamber.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerTotalDose, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgms, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByDD, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, _deviceType))

            ' This is the DAP chamber group. It has a per-pulse entry, which the DAPCheckPlus
            ' group further down does not.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRatioDapChamberByDapCheck, Sensors.DAPChamber, _deviceType))
            ' Temperature is listed once each for IonChamber, DAPChamber and DAPCheckPlus. The
            ' device type is the same for all three, so only the sensor tells them apart.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DAPChamber, _deviceType))

            ' This is the dose diode group, with the same dose set as the Multi and ion chamber
            ' groups but no temperature entry.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerTotalDose, Sensors.DoseDiode, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByIC, Sensors.DoseDiode, _deviceType))

            ' mA and Light sensors each contribute two rate or total items here, and each has a
            ' Serial entry further down.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.LuminanceRate, Sensors.Light, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.IlluminanceRate, Sensors.Light, _deviceType))


            ' This is the DAPCheckPlus group. Its ratio item is the reverse of the DAPChamber
            ' ratio above.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPCheckPlus, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRatioDapCheckByDapChamber, Sensors.DAPCheckPlus, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DAPCheckPlus, _deviceType))

            ' These two entries are added after all the sensor groups, so they come near the end
            ' of Items.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.SensorID, Sensors.Digitizer, _deviceType))

            ' Serial is added for six sensors: Multi, DoseDiode, IonChamber, mA, Light and
            ' DAPCheckPlus. Digitizer and DAPChamber have no Serial entry in this profile.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.DoseDiode, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.mA, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.Light, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.DAPCheckPlus, _deviceType))
        End With
        ' The profile is built only after every entry has been added, so it receives the complete
        ' item list.
        Return New ViewingProfile(data)
    End Function


    ''' <summary>
    ''' This shorter overload fills in the device type from the shared _deviceType. It gives the
    ''' same entry as the explicit triples in CreateAccuGoldLegacyCompatibleProfile.
    ''' </summary>
    Private Shared Sub Add(profile As ViewingProfileData, itemType As ItemType, sensorType As SensorType)
        Add(profile, itemType, sensorType, _deviceType)
    End Sub

    ''' <summary>
    ''' This overload builds one triple from the three arguments and appends it to profile.Items, so
    ''' each call adds one entry at the end. Any existing triple with the same values is not checked
    ''' for.
    ''' </summary>
    Private Shared Sub Add(profile As ViewingProfileData, itemType As ItemType, sensorType As SensorType, deviceType As DeviceType)
        With profile.Items
            .Add(New MeasurementItemIdentifierTriple(itemType, sensorType, deviceType))
        End With
    End Sub

End Class
End Namespace
