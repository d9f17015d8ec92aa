' Builds the fixed, ordered lists of measurement columns shown for combinations of sensors that
' include a DAP chamber or DAPCheckPlus sensor. Every override follows the same steps: it creates
' a ViewingProfileData with the inherited automatic name and GUID, lets AddBasicDigitizerItems add
' the common items first, appends item/sensor/device identifiers in display order, and ends with
' the sensorless user comment. It then wraps the data in a ViewingProfile. The only inherited
' state the methods read is AutomaticProfileName, AutomaticProfileGuid and DeviceType, so profiles
' built for the same mapper instance differ only in their item lists.
Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

        ''' <summary>
        ''' Profile for an ion chamber plus dose diode paired with DAPCheckPlus. After the basic
        ''' digitizer items it adds 11 entries: a DAP pair, an ion chamber dose pair, a diode dose
        ''' pair, four digitizer items and the comment. It is the only profile here that adds
        ''' TriggerSensor and TriggerLevel.
        ''' </summary>
        Protected Overrides Function ProfileForICDDAndDapCheckFluro() As ViewingProfile

            ' Each method in this class uses the same name and GUID, so every profile produced
            ' here carries the same identity whatever its items. New Guid(String) throws
            ' FormatException if the constant cannot be parsed, so a bad constant fails here on
            ' every profile build.
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' This call runs before the With block, so its items come before every sensor-specific
            ' item in the display order.
            AddBasicDigitizerItems(profileData)
            ' Add order is display order.
            With profileData.Items
                ' An entry is identified by item type, sensor and this mapper's DeviceType
                ' together. The same item type can therefore appear more than once, as with Dose
                ' from IonChamber and Dose from DoseDiode below.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))

                ' The trigger entries sit between the diode and pulse entries, so adding them
                ' elsewhere would move them in the displayed column order.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerSensor, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, Me.DeviceType))

                ' UserComment has no real sensor, so it is keyed to Sensors.Null. Every profile in
                ' this class adds it last, which keeps it as the final column.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))

            End With
            Return New ViewingProfile(profileData)

        End Function

        ''' <summary>
        ''' Clamp variant of the ion chamber profile. It swaps the diode for the mA current pair and
        ''' adds dose per mAs, but drops the trigger items.
        ''' </summary>
        Protected Overrides Function ProfileForICClampAndDapCheckFluro() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType))
                ' DosePermAs stays with the other IonChamber entries rather than next to the mA
                ' current pair that follows.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))

                ' The per-pulse dose comes after PulseRate, not beside the other IonChamber
                ' entries, because position follows add order alone.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))

            End With

            Return New ViewingProfile(profileData)

        End Function

        ''' <summary>
        ''' Uses the DAPChamber sensor for every DAP-type item instead of DAPCheckPlus, and the dose
        ''' diode for dose items. It shows three per-unit quantities: DAP per pulse, dose per mAs
        ''' and DAP per mAs.
        ''' </summary>
        Protected Overrides Function ProfileForDapDDAndClampFluro() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
                ' DAP per pulse is grouped with the DAPChamber totals here. By contrast, DAP per
                ' mAs is placed only after the mA current pair.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))

                ' DAP per mAs sits between the current pair and the pulse entries. Moving it
                ' changes only the display position, not the entry's identity.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))

            End With
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Carries DAP readings from both DAPCheckPlus and DAPChamber. DoseAreaProduct and
        ''' DoseAreaProductRate therefore each appear twice, told apart only by the sensor in the
        ''' triple.
        ''' </summary>
        Protected Overrides Function ProfileForDapDDAndDapCheckFluro() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(
                        ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, Me.DeviceType))

                ' These second DAP entries use DAPChamber, so they do not collide with the
                ' DAPCheckPlus entries just above.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))

                ' DAP per pulse comes from DAPCheckPlus here, although DAPChamber totals are also
                ' listed. Changing the sensor would change which reading the column binds to.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))

            End With
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Profile without any dose entries. It has both DAP sources, the mA current pair, pulse
        ''' entries and a per-pulse DAP value.
        ''' </summary>
        Protected Overrides Function ProfileForDapClampAndDapCheckFluro() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(
                        ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))

                ' DAP per pulse here is taken from DAPChamber, unlike the DAPCheckPlus per-pulse
                ' entry in ProfileForDapDDAndDapCheckFluro.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Combines the DAPCheckPlus DAP pair with the diode dose pair and the mA current pair. It
        ''' shows per-pulse values for both DAP and dose, each from its own sensor.
        ''' </summary>
        Protected Overrides Function ProfileForDDClampAndDapCheckFluro() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(
                        ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))

                ' The per-pulse DAP entry follows the diode items, while the per-pulse diode dose
                ' is deferred until after PulseRate.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With
            Return New ViewingProfile(profileData)

        End Function

        ''' <summary>
        ''' Largest profile here. It adds Multi-sensor entries (HVL, kV average, dose, dose rate,
        ''' filtration) after the DAPCheckPlus, ion chamber and diode entries. The digitizer pulse
        ''' entries are split rather than kept together.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICDDAndDapCheckFluro() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(
                        ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(
                        ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, Me.DeviceType))

                ' TotalPulseCount is placed directly after the DAP pair, while PulseRate comes
                ' only after the ion chamber dose-per-pulse entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(
                        ItemTypes.DosePerPulse, Sensors.IonChamber, Me.DeviceType))
                ' Because order is positional, this PulseRate lands between the ion chamber and
                ' diode groups.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(
                        ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, Me.DeviceType))

                ' The Multi sensor supplies the beam-quality entries. HVL and KVAverage are listed
                ' ahead of the Multi dose pair.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))

                ' This is the third Dose/DoseRate pair in the profile, after IonChamber and
                ' DoseDiode, and it is distinct only by its Multi sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With
            ' The finished data, basic digitizer items first and the comment last, is handed to
            ' ViewingProfile as the return value.
            Return New ViewingProfile(profileData)

        End Function

    End Class

End Namespace
