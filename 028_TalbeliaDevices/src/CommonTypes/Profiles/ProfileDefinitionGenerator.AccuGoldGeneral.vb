' Builds a viewing profile with a fixed name and Guid that lists the measurement items to show, in
' a set order. The list starts with a hierarchical index item, then timing and pulse items from
' the digitizer. Dose, rate, temperature, current, light and kV items follow, grouped by sensor,
' and the list ends with connection, sensor-ID, serial and user-comment items. Each item is a
' triple of item type, sensor type and device type, and all but the first share the class's
' _deviceType field.
Option Strict On
Option Explicit On

Imports Talbelia.Devices.AccuGold.Definitions
Imports Definitions = Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
Partial Public NotInheritable Class ProfileDefinitionGenerator

    ''' <summary>
    ''' Shared, so no instance is needed, and each call builds a new ViewingProfileData and profile
    ''' from scratch. Callers therefore never share one mutable item list between profiles.
    ''' </summary>
    Public Shared Function CreateAccuGoldGeneralProfile() As ViewingProfile

        ' The name and Guid are constants, so every call yields a profile with the same identity.
        Dim definition = New ViewingProfileData("AG3 General", New Guid("221F04A9-B7B8-4613-A875-B21C84B31B69"))

        ' The order of the Add calls is the order of the items in the list; moving a line moves
        ' its item. Forty-four triples are added in total.
        With definition.Items

            ' This is the only item built from the framework's standard types, with an empty
            ' sensor and an empty device. It therefore does not depend on _deviceType.
            .Add(New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.StartTime, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Duration, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.FullWidthHalfMax, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.PulseRate, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.PulseAverageDuration, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.AirPressure, Sensors.Digitizer, _deviceType))
            ' An item type can appear under several sensors because the sensor is part of the
            ' triple. KiloVoltPeak here (Multi) and further down (Dynalyzer) gives two distinct
            ' entries.
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.KiloVoltPeak, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Dose, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.DoseRate, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.DosePerPulse, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.PeakAverageRate, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.HVL, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Filtration, Sensors.Multi, _deviceType))
            ' Dose, DoseRate and DosePerPulse repeat for the Multi, IonChamber and DoseDiode
            ' sensors, giving three separate entries of each type.
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Dose, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.DoseRate, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.DosePerPulse, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Temperature, Sensors.IonChamber, _deviceType))
            ' Both the DAPChamber and DAPCheckPlus sensors have DoseAreaProduct,
            ' DoseAreaProductRate and Temperature items. Only DAPChamber also has
            ' DoseAreaProductPerPulse.
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.DoseAreaProduct, Sensors.DAPChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Temperature, Sensors.DAPChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Dose, Sensors.DoseDiode, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.DoseRate, Sensors.DoseDiode, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.DosePerPulse, Sensors.DoseDiode, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Current, Sensors.mA, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.CurrentRate, Sensors.mA, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.LuminanceRate, Sensors.Light, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.IlluminanceRate, Sensors.Light, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Temperature, Sensors.DAPCheckPlus, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.KVAverage, Sensors.Dynalyzer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.KVPPV, Sensors.Dynalyzer, _deviceType))
            ' The connection and sensor-ID items are placed after all measured values, so
            ' identification columns come last.
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.ConnectionType, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.SensorID, Sensors.Digitizer, _deviceType))
            ' Serial items are listed for five sensors: Multi, DoseDiode, IonChamber, Light and
            ' DAPCheckPlus.
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Serial, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Serial, Sensors.DoseDiode, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Serial, Sensors.IonChamber, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Serial, Sensors.Light, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.Serial, Sensors.DAPCheckPlus, _deviceType))
            ' UserComment uses Sensors.Null, so it is tied to the device type but to no particular
            ' sensor.
            .Add(New MeasurementItemIdentifierTriple(Definitions.ItemTypes.UserComment, Sensors.Null, _deviceType))

        End With

        ' The populated definition is wrapped in the ViewingProfile that is handed back to the
        ' caller.
        Return New ViewingProfile(definition)

    End Function

End Class
End Namespace
