' Builds the automatic viewing profiles for seven sensor combinations: the AgmsDLP pairings with
' Dynalyzer, each with a Fluro and a Mammo variant, the same three with a clamp, and one with DD.
' Every override follows the same steps. It creates a fresh ViewingProfileData under the shared
' automatic name and GUID, and lets AddBasicDigitizerItems fill it first. It then appends its own
' item/sensor/device triples and wraps the data in a ViewingProfile. Because the name and GUID
' never vary, the profiles differ only in their item lists. These members override ProfileMapper
' hooks, so which one runs is decided by the base class.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

        ''' <summary>
        ''' Base pairing with 11 items of its own. The other six methods repeat these items in the
        ''' same order and insert extra ones for their variant.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPAndDynalyzer() As ViewingProfile
            ' A new data object is built on every call, so no two returned profiles share an item
            ' list. Editing one profile's items cannot leak into another.
            Dim pData As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
            ' Called before the With block, so the digitizer items come before every triple
            ' appended below. Moving this call would change where those items sit relative to the
            ' rest.
            AddBasicDigitizerItems(pData)
            With pData.Items
                ' Each item is keyed by item type, sensor and Me.DeviceType together, so one item
                ' type can appear more than once. Here KVAverage from Dynalyzer and KVAverage from
                ' Multi are two distinct entries.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))
                ' FullWidthHalfMax and TotalPulseCount are tied to the digitizer sensor, even
                ' though they sit between the Dynalyzer and DLPChamber entries.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))
                ' The DoseLengthProduct items all come from the DLPChamber sensor. In the Fluro
                ' variants a third, per-pulse item joins them.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                ' Second KVAverage entry, told apart from the one at the top only by its Multi
                ' sensor. Removing either one leaves the other in place.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                ' UserComment uses Sensors.Null and is the last triple added in all seven methods.
                ' Any new item belongs above it to keep that layout.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With

            ' The whole item list is passed in at construction, so pData must be complete before
            ' this line.
            Return New ViewingProfile(pData)
        End Function

        ''' <summary>
        ''' Fluro variant: the base list plus DoseLengthProductPerPulse, PulseRate and DosePerPulse.
        ''' That is 11 + 3 = 14 items after the basic digitizer ones.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPAndDynalyzerFluro() As ViewingProfile
            Dim pData As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(pData)
            With pData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
                ' Per-pulse DLP is kept next to the other DLPChamber items rather than at the end
                ' of the list.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, Me.DeviceType))
                ' PulseRate goes in just before TotalPulseCount, so the two digitizer pulse items
                ' are adjacent.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                ' DosePerPulse sits between Dose and HVL in the Multi group, the same place it
                ' takes in the clamp Fluro variant.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With

            Return New ViewingProfile(pData)
        End Function

        ''' <summary>
        ''' Mammo variant: the base list plus Filtration, TubeAnode and TubeFilter from the Multi
        ''' sensor. That is 11 + 3 = 14 items after the basic digitizer ones.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPAndDynalyzerMammo() As ViewingProfile
            Dim pData As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(pData)
            With pData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                ' These three Multi items follow HVL and come before UserComment. The clamp Mammo
                ' variant repeats them in the same order.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With

            Return New ViewingProfile(pData)
        End Function

        ''' <summary>
        ''' Clamp variant: the base list plus Current and CurrentRate on Sensors.mA. That is 11 + 2
        ''' = 13 items after the basic digitizer ones.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClampAndDynalyzer() As ViewingProfile
            Dim pData As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(pData)
            With pData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                ' The two Sensors.mA items are always the last entries before UserComment in every
                ' clamp variant.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With

            Return New ViewingProfile(pData)
        End Function

        ''' <summary>
        ''' Clamp Fluro combines the Fluro list (14) with the two Sensors.mA items, giving 16 items
        ''' after the basic digitizer ones.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClampAndDynalyzerFluro() As ViewingProfile
            Dim pData As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(pData)
            With pData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                ' Only the Sensors.mA pair separates this list from the non-clamp Fluro list.
                ' Changes to the shared Fluro items must be made in both methods.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With

            Return New ViewingProfile(pData)
        End Function

        ''' <summary>
        ''' Clamp Mammo combines the Mammo list (14) with the two Sensors.mA items, giving 16 items
        ''' after the basic digitizer ones.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClampAndDynalyzerMammo() As ViewingProfile
            Dim pData As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(pData)
            With pData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, Me.DeviceType))
                ' Placed after the Mammo-only Multi items, so the mA pair stays last before
                ' UserComment, as in the other clamp variants.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With

            Return New ViewingProfile(pData)
        End Function

        ''' <summary>
        ''' DD variant: the base list plus Dose and DoseRate from the DoseDiode sensor. That is 11 +
        ''' 2 = 13 items after the basic digitizer ones.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDAndDynalyzer() As ViewingProfile
            Dim pData As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(pData)
            With pData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                ' Dose is added here for DoseDiode and again below for Multi. The sensor in the
                ' triple is what keeps the two readings separate.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
                ' The Multi group is unchanged from the base pairing. The DoseDiode items are
                ' inserted ahead of it rather than replacing its Dose entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                ' Ends the DD list the same way as the other six, with UserComment on
                ' Sensors.Null.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With

            Return New ViewingProfile(pData)
        End Function

    End Class

End Namespace
