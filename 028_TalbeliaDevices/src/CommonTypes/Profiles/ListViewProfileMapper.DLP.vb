' Builds the automatic viewing profiles for measurement setups built around a DLP chamber, each
' one alone or combined with a multi-sensor, dose diode, mA clamp or DAPCheckPlus sensor. Each
' override fills a fresh ViewingProfileData in the same order: it names it with the inherited
' automatic name and GUID, calls AddBasicDigitizerItems, then adds setup-specific (item type,
' sensor, DeviceType) triples, and finally wraps the data in a ViewingProfile. The methods share
' no state beyond the inherited AutomaticProfileName, AutomaticProfileGuid and DeviceType values.
' The three Mammo overrides build nothing themselves and return the profile of another setup.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions
Imports System.Collections.ObjectModel

Namespace CommonTypes.Profiles
    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

        ''' <summary>
        ''' Covers a setup with a multi-sensor, an mA clamp and a DLP chamber. It lists kVp, dose
        ''' and rate values from Sensors.Multi, charge and its rate from Sensors.mA, and DLP and its
        ''' rate from the chamber.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClamp() As ViewingProfile
            ' Every profile in this class gets the same name and GUID, so callers cannot tell the
            ' setups apart by identity. New Guid throws a FormatException if AutomaticProfileGuid
            ' is not a valid GUID string.
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' The basic digitizer items are added before any setup item, so they come first in
            ' data.Items and the setup items follow them.
            AddBasicDigitizerItems(data)

            ' The order of these Add calls is the order of the items in data.Items. Inserting a
            ' line here moves every item after it.
            With data.Items
                ' Each triple pairs a quantity with the sensor that supplies it and with the
                ' inherited DeviceType. The same ItemTypes value can appear more than once if its
                ' sensors differ.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                ' In every profile here, DLP and its rate always come from Sensors.DLPChamber,
                ' never from the multi-sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
                ' Each method that builds its own data ends with a UserComment item on
                ' Sensors.Null. The comment is not tied to any measuring sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Adds Dose and DoseRate twice: once from Sensors.Multi, and again from Sensors.DoseDiode.
        ''' The triples differ only in their sensor, which keeps the two readings separate.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDD() As ViewingProfile
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(data)

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                ' These are the diode readings that pair with the multi-sensor Dose and DoseRate
                ' added above. Removing the sensor part would make them duplicates.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Covers a DLP chamber used on its own. Besides DLP and its rate, it lists the chamber
        ''' temperature and the digitizer air pressure, unlike the combined setups.
        ''' </summary>
        Protected Overrides Function ProfileForDLP() As ViewingProfile
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(data)

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                ' Temperature is read from the DLP chamber, while the air pressure on the next
                ' line comes from the digitizer.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Covers a DLP chamber with a dose diode. Its items are a subset of the DLPDDClamp list in
        ''' the same order, which only adds the mA and pulse-rate entries.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDD() As ViewingProfile
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(data)
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Covers a DLP chamber with an mA clamp. It adds the chamber DLP per mAs and has no pulse
        ''' items of its own beyond the basic digitizer ones.
        ''' </summary>
        Protected Overrides Function ProfileForDLPAndClamp() As ViewingProfile
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(data)

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                ' DoseLengthProductPermAs belongs to the chamber sensor, not to Sensors.mA, even
                ' though it relates DLP to the clamp charge.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPermAs, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' The fluoroscopy form of DLPAndClamp. It keeps the same items and adds per-pulse values
        ''' plus the digitizer pulse count and rate.
        ''' </summary>
        Protected Overrides Function ProfileForDLPAndClampFluro() As ViewingProfile
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(data)

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                ' The per-pulse charge is taken from the clamp sensor, as the total charge and its
                ' rate are.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPermAs, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                ' DLP per pulse follows the digitizer pulse items in this list. In
                ' ProfileForDLPFluro, the same item comes before them.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' The fluoroscopy form of the chamber-only profile. It drops temperature and air pressure
        ''' and instead lists DLP per pulse, pulse rate and total pulse count.
        ''' </summary>
        Protected Overrides Function ProfileForDLPFluro() As ViewingProfile
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(data)

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Combines the chamber, the dose diode and the mA clamp. Unlike ProfileForAgmsDLPClamp,
        ''' its dose values come from Sensors.DoseDiode, not from the multi-sensor.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDClamp() As ViewingProfile
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(data)
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' The clamp items are added after TotalPulseCount, so here they follow the diode
                ' and pulse entries instead of the DLP entries.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' The fluoroscopy form of DLPDD. It adds per-pulse values for both the chamber (DLP) and
        ''' the diode (dose), plus the pulse rate.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDFluro() As ViewingProfile
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(data)

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' DosePerPulse is taken from the diode, matching the Dose and DoseRate above it.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Builds no list of its own. The mammography multi-sensor plus DLP setup gets exactly the
        ''' profile returned by ProfileForAgmsDLP.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPMammo() As ViewingProfile
            Return ProfileForAgmsDLP()
        End Function

        ''' <summary>
        ''' Delegates to the Fluro profile, not to ProfileForAgmsDLPDD. Any change to
        ''' ProfileForAgmsDLPDDFluro therefore also changes this setup.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDMammo() As ViewingProfile
            Return ProfileForAgmsDLPDDFluro()
        End Function

        ''' <summary>
        ''' Returns the same item list as ProfileForAgmsDLPClamp, so editing that method also
        ''' changes this setup.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClampMammo() As ViewingProfile
            Return ProfileForAgmsDLPClamp()
        End Function

        ''' <summary>
        ''' Combines the DLP chamber with a DAPCheckPlus sensor. It lists only the chamber DLP and
        ''' its rate next to the dose-area product and its rate.
        ''' </summary>
        Protected Overrides Function ProfileForDLPAndDAPCheck() As ViewingProfile
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(data)
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                ' DoseAreaProduct values are bound to Sensors.DAPCheckPlus, the only place in this
                ' class that this sensor is used.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            ' A new ViewingProfileData and ViewingProfile are built on each call, so calling a
            ' method twice returns two separate objects with the same contents.
            Return New ViewingProfile(data)
        End Function
    End Class
End Namespace
