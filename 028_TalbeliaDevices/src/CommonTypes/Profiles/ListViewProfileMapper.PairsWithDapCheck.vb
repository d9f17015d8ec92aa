' Builds the automatic viewing profiles for a set of sensor combinations, most of which include
' the DAPCheckPlus sensor, by overriding hooks of the base mapper. Each override follows the same
' order: create a ViewingProfileData under the shared automatic name and GUID, let
' AddBasicDigitizerItems seed it, append measurement items, then wrap the data in a new
' ViewingProfile. Each item is a triple of item type, sensor and DeviceType, so one item type can
' appear more than once under different sensors. The only state the methods share is the inherited
' name, GUID and DeviceType values they read.
Option Strict On
Option Explicit On

Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Imports Talbelia.Devices.AccuGold.Definitions


Namespace CommonTypes.Profiles
Partial Public Class ListViewProfileMapper
    Inherits ProfileMapper

#Region "Constants"

#End Region

#Region "Profiles for specific Sensor Configurations"


    ''' <summary>
    ''' Returns a profile for ion chamber plus dose diode plus DAPCheckPlus: eight items after the
    ''' basic digitizer set, with DAP first, ion chamber dose next, then pulse count, diode dose and
    ''' comment.
    ''' </summary>
    Protected Overrides Function ProfileForICDDAndDapCheck() As ViewingProfile

        ' Every method here uses the same name and GUID, so the profiles they return cannot be
        ' told apart by identity. New Guid throws a FormatException if the string is not in a GUID
        ' format, and then no profile is built.
        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' Called before the With block, so the basic digitizer items come ahead of the
        ' sensor-specific items that are added below.
        AddBasicDigitizerItems(pData)

        ' The sequence of Add calls is the sequence in which items enter pData.Items; reorder them
        ' with care if consumers rely on that order.
        With pData.Items
            ' DAP and DAP rate are always added as a pair for the same sensor, here and in every
            ' other method of this file.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            ' Dose and DoseRate share their item types with the diode lines below; only the sensor
            ' in the triple separates the two.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            ' TotalPulseCount is tied to the Digitizer sensor, not to the chamber whose dose it
            ' accompanies.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' UserComment uses Sensors.Null because it carries no sensor reading; every method in
            ' this file ends with this item.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        ' The data object is handed to the ViewingProfile constructor and is not used again here.
        Return New ViewingProfile(pData)

    End Function

    ''' <summary>
    ''' Same as the ion chamber and diode profile, except that the diode items are replaced by
    ''' current items from the mA sensor and by dose per mAs. That gives nine added items.
    ''' </summary>
    Protected Overrides Function ProfileForICClampAndDapCheck() As ViewingProfile

        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(pData)

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            ' Current and CurrentRate come from the mA sensor only in the clamp variants, which
            ' are the methods whose names contain Clamp.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' DosePermAs is paired with IonChamber here because the ion chamber is the dose sensor
            ' in this setup; the diode variants use DoseDiode instead.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(pData)

    End Function
    ''' <summary>
    ''' Pairs two DAP sources, DAPCheckPlus and DAPChamber, under the same item types, with diode
    ''' dose and pulse count added after them. That gives eight added items.
    ''' </summary>
    Protected Overrides Function ProfileForDapDDAndDapCheck() As ViewingProfile

        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(pData)

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            ' This repeats the two item types from the lines above with a different sensor, so the
            ' triples stay distinct.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' In this method the pulse count comes after the diode items, whereas the ion chamber
            ' methods place it straight after the chamber dose.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(pData)

    End Function


    ''' <summary>
    ''' Combines two DAP sources with mA current. No dose sensor is present, so there is no
    ''' DosePermAs and no pulse count beyond the basic set. That gives seven added items, the fewest
    ''' in this file.
    ''' </summary>
    Protected Overrides Function ProfileForDapClampAndDapCheck() As ViewingProfile

        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(pData)

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))


            ' Two blank lines precede this block, where the DAP plus diode variant adds its diode
            ' items.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(pData)

    End Function

    ''' <summary>
    ''' Combines DAPCheckPlus, the dose diode and mA current. Because the diode is the only dose
    ''' sensor, DosePermAs is tied to DoseDiode. That gives eight added items.
    ''' </summary>
    Protected Overrides Function ProfileForDDClampAndDapCheck() As ViewingProfile

        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(pData)

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' The sensor given for DosePermAs must be the one that supplies Dose in this profile;
            ' here that is DoseDiode.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(pData)

    End Function
    ''' <summary>
    ''' Extends the ion chamber and diode profile with three items from Sensors.Multi, namely kV
    ''' average, dose and HVL, for a total of eleven added items.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICDDAndDapCheck() As ViewingProfile

        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(pData)

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' The Multi sensor items are added as a group of three in every method that uses that
            ' sensor.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            ' This second Dose item differs from the IonChamber and DoseDiode doses only by its
            ' sensor.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(pData)

    End Function
    ''' <summary>
    ''' The ion chamber and clamp profile extended with the three Multi items, giving twelve added
    ''' items. DosePermAs stays on IonChamber.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICClampAndDapCheck() As ViewingProfile

        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(pData)

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' Matches the ion chamber and clamp profile, where DosePermAs also uses IonChamber
            ' rather than Multi.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(pData)

    End Function
    ''' <summary>
    ''' Unlike the other methods in this file, this one adds no DAPCheckPlus items. It pairs
    ''' DAPChamber with the diode, the Multi sensor and mA current, for twelve added items.
    ''' </summary>
    Protected Overrides Function ProfileForAmgsDapDDAndClamp() As ViewingProfile

        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(pData)

        With pData.Items
            ' DAP starts from DAPChamber here because DAPCheckPlus is not part of this
            ' combination.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' DosePermAs uses DoseDiode, as in the diode and clamp profile, and not the Multi
            ' dose.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(pData)

    End Function
    ''' <summary>
    ''' The DAP plus diode profile with the three Multi items appended after the pulse count, giving
    ''' twelve added items. It has no current items, so it also has no DosePermAs.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDapDDAndDapCheck() As ViewingProfile

        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(pData)

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' The Multi group is placed after TotalPulseCount, as in the other methods with names
            ' starting with Agms.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        ' The profile is returned directly without being stored, so each call builds a new
        ' ViewingProfile.
        Return New ViewingProfile(pData)

    End Function

#End Region


End Class
End Namespace
