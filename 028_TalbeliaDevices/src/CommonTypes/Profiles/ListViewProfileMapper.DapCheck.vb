#Region " Imports "

Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Profiles


#End Region

Namespace CommonTypes.Profiles

    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

#Region " Constants "

#End Region

#Region " Profiles - (DapCheck + sensor + Digitizer)"

        Protected Overrides Function ProfileForDAPCheckPlusSensor() As ViewingProfile

            ' Each call builds a new ViewingProfileData, so repeated calls never share one item
            ' list between profiles.
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' This runs before the With block, so the digitizer items come first in the list. The
            ' sensor items below follow them in display order.
            AddBasicDigitizerItems(viewingProfileData)

            With viewingProfileData.Items

                ' With DAP Check Plus as the only dose sensor, DAP and DAP rate head the sensor
                ' rows.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DAPCheckPlus, DeviceType))

                ' Air pressure is read from the digitizer, not from the DAP Check Plus, although
                ' temperature above comes from the DAP Check Plus.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                ' The user comment uses Sensors.Null because no sensor supplies it. It is added
                ' last in every profile here, so it is always the final row.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With

            ' DeviceType is passed into every triple, so all items are tagged with this mapper's
            ' device type. An item is identified by item type, sensor and device type together.
            Return New ViewingProfile(viewingProfileData)

        End Function

#End Region

#Region " Profiles - (DapCheck + AGMS + Digitizer)"

        ''' <summary>
        ''' Summary: AG3000 x-ray with Multi and DAP Check
        ''' Display: Dose, Dose Rate, DAP (DAP Check), DAP Rate (DAP Check), HVL, Operating kV, Total Pulses, Filtration, User Comment 
        ''' In: DAP Check, Digitizer, Multi
        ''' Out: string
        ''' </summary>
        Protected Overrides Function ProfileForAgmsAndDapCheck() As ViewingProfile

            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)

            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                ' Dose, rate, HVL and kV come from the multi-sensor. It is the only dose source in
                ' this combination, so there is a single Dose row.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' Filtration is placed after the digitizer's pulse count, so it shows below Total
                ' Pulses, not with the other multi-sensor rows above.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With

            Return New ViewingProfile(viewingProfileData)

        End Function

        ''' <summary>
        ''' Summary: AG3000 x-ray with IC and DAP Check
        ''' Display: Dose, Dose Rate, DAP (DAP Check), DAP Rate (DAP Check), Total Pulses, User Comment 
        ''' In: DAP Check, Digitizer, IC
        ''' Out: string
        ''' </summary>
        Protected Overrides Function ProfileForICAndDapCheck() As ViewingProfile

            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)

            With viewingProfileData.Items

                ' The rows are laid out in the order of these Add calls. DAP Check rows come
                ' before the ion chamber dose.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With

            Return New ViewingProfile(viewingProfileData)

        End Function

        ''' <summary>
        ''' Summary: AG3000 x-ray with DAP Chamber and DAP Check
        ''' Display: DAP Chamber, DAP Rate Chamber, DAP, DAP Rate, Total Pulses
        ''' In: DAP Check, DAP Chamber, Digitizer
        ''' Out: string
        ''' </summary>
        Protected Overrides Function ProfileForDapAndDapCheck() As ViewingProfile

            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)

            ' Both sensors here report the same item types. The sensor part of each triple keeps
            ' the DAP chamber rows and the DAP Check Plus rows apart. The chamber rows are added
            ' first, so they show above.
            With viewingProfileData.Items

                'DAPChamber
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

                'DAPCheckPlus 
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                ' Unlike most other profiles in this file, no Total Pulses row is added here.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With

            Return New ViewingProfile(viewingProfileData)

        End Function

        ''' <summary>
        ''' Summary: AG3000 x-ray with Dose Diode and DAP Check
        ''' Display: Dose, Dose Rate, DAP (DAP Check), DAP Rate (DAP Check), Total Pulses, Pulse Rate, User Comment 
        ''' In: DAP Check, Digitizer, Dose Diode
        ''' Out: string
        ''' </summary>
        Protected Overrides Function ProfileForDDAndDapCheck() As ViewingProfile

            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)

            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With

            Return New ViewingProfile(viewingProfileData)

        End Function

        ''' <summary>
        ''' Summary: AG3000 x-ray with Clamp (Current) and DAP Check
        ''' Display: Current, Current Rate, DAP (DAP Check), DAP Rate (DAP Check), Total Pulses, Pulse Rate, User Comment
        ''' In: DAP Check, Digitizer, Clamp (Current)
        ''' Out: string
        ''' </summary>
        Protected Overrides Function ProfileForClampAndDapCheck() As ViewingProfile

            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)

            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                ' No pulse count row is added in this combination. The clamp supplies current and
                ' current rate in its place.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With

            Return New ViewingProfile(viewingProfileData)

        End Function

        ''' <summary>
        ''' Summary: AG3000 x-ray with AGMS and IC and DAP Check
        ''' Display: Dose, Dose Rate, DAP (DAP Check), DAP Rate (DAP Check), HVL, Operating kV, Total Pulses, User Comment 
        ''' In: DAP Check, Digitizer, IC, Multi
        ''' Out: string
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICAndDapCheck() As ViewingProfile

            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)

            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                ' Dose appears twice in this profile: the ion chamber Dose here and the
                ' multi-sensor Dose below. The sensor member of each triple keeps them as separate
                ' rows.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                ' In this profile the multi-sensor rows follow Total Pulses, and kV is listed
                ' before Dose and HVL.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With

            Return New ViewingProfile(viewingProfileData)

        End Function

        ''' <summary>
        ''' Summary: AG3000 x-ray with AGMS and DAP Chamber and DAP Check
        ''' Display: DAP Chamber, DAP Rate Chamber, DAP, DAP Rate, Operating kV, Dose, HVL, Dose Rate, User Comment
        ''' In: DAP Check, DAP Chamber, Digitizer, Multi
        ''' Out: string
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapAndDapCheck() As ViewingProfile

            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)

            With viewingProfileData.Items

                'DAPChamber
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

                'DAPCheckPlus 
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                'Multi
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With

            Return New ViewingProfile(viewingProfileData)

        End Function

        ''' <summary>
        ''' Summary: AG3000 x-ray with AGMS and Dose Diode and DAP Check
        ''' Display: Dose Diode, Dose Rate Diode, DAP (DAP Check), DAP Rate (DAP Check), HVL, Operating kV, Dose, User Comment 
        ''' In: DAP Check, Dose Diode, Multi
        ''' Out: string
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDDAndDapCheck() As ViewingProfile

            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)

            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                ' The diode and the multi-sensor each add Dose and DoseRate. That gives two rows
                ' per item type, diode rows first.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With

            Return New ViewingProfile(viewingProfileData)

        End Function

        ''' <summary>
        ''' Summary: AG3000 x-ray with AGMS and Clamp (Current) and DAP Check
        ''' Display: Current, Current Rate, DAP (DAP Check), DAP Rate (DAP Check), Operating kV, Dose, User Comment
        ''' In: DAP Check, Clamp (Current), Multi
        ''' Out: string
        ''' </summary>
        Protected Overrides Function ProfileForAgmsClampAndDapCheck() As ViewingProfile

            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)

            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                ' Dose per mAs further down is taken from the multi-sensor. The current it relates
                ' to comes from the clamp rows that follow.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                ' DosePermAs is tied to Sensors.Multi here, while the IC, diode and clamp profile
                ' ties it to the ion chamber. The row follows the dose sensor of each combination.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With

            Return New ViewingProfile(viewingProfileData)

        End Function

        ''' <summary>
        ''' Summary: AG3000 x-ray with Clamp (Current) and IC and DDRate and Ready
        ''' Display: Clamp (Current), Clamp (Current) Rate, Dose, DoseRate, DoseDiode, DoseDiodeRate, Total Pulses, Dose per mAs, Pulse Rate, User Comment 
        ''' In: IC, Clamp (Current), Digitizer, Ready
        ''' Out: string()
        ''' </summary>
        Protected Overrides Function ProfileForICDDAndClamp() As ViewingProfile

            ' This is the only profile in this file without DAP Check Plus rows. Dose comes from
            ' both the ion chamber and the diode.
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)

            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' Dose per mAs is taken from the ion chamber, not the diode. It is placed after
                ' Total Pulses and before Pulse Rate.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
                ' PulseRate from the digitizer is added explicitly only in this profile of this
                ' file. It sits just above the user comment.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With

            Return New ViewingProfile(viewingProfileData)

        End Function

#End Region

    End Class

End Namespace
