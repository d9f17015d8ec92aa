' Builds the fixed viewing layouts for the six IC/DD and DAP/DD Clamp-and-Dynalyzer variants, each
' in a general, fluoroscopy and mammography form. Each method overrides a ProfileMapper member and
' follows the same steps. It creates a ViewingProfileData under the inherited automatic name and
' Guid, then appends MeasurementItemIdentifierTriple entries of item type, sensor and this
' mapper's DeviceType. It then sets a 4 by 4 size and wraps the data in a new ViewingProfile. No
' state is kept between calls, and every list here holds exactly sixteen entries, with Empty/Null
' triples padding the profiles whose groups come up short.
Namespace CommonTypes.Profiles

    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper


#Region "Profiles for IC"

        ' AGMS - IC/DD, Clamp, and Dynalyzer
        Protected Overrides Function ProfileForAgmsICDDClampAndDynalyzer() As Obdedex.MeasurementFramework.Profiles.ViewingProfile
            ' All six profiles in this class get the same AutomaticProfileName and
            ' AutomaticProfileGuid, so they share one name and Guid and differ only in their item
            ' lists and in the DeviceType carried by each triple.
            Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' Entries go into Items in the order of the Add calls, so reordering lines reorders
            ' the profile. The count here is 3 header items + 3 IC + 3 DD + 3 Multi + 3
            ' mA/Digitizer + 1 Empty = 16, which equals the 4 columns × 4 rows set after the list.
            With profileData.Items
                ' Each triple is built as item type, then sensor, then Me.DeviceType. The device
                ' type is read from this mapper when the method runs, so the same code produces
                ' triples for whatever DeviceType currently holds.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KiloVoltPeak, AccuGold.Definitions.Sensors.Dynalyzer, Me.DeviceType))
                ' Duration is taken from the Digitizer sensor, not the Dynalyzer, even though it
                ' sits with the two Dynalyzer kV items. A triple with a different sensor names a
                ' different item, so the sensor must stay as written for the same reading to
                ' appear.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))

                ' IC
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.IonChamber, Me.DeviceType))
                ' The ion chamber group holds Dose, DoseRate and DosePermAs, all on the IonChamber
                ' sensor.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.IonChamber, Me.DeviceType))
                ' DosePermAs appears on both IC and DD in this general profile. The fluoroscopy
                ' variant puts DosePerPulse on the same two sensors in its place.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DosePermAs, AccuGold.Definitions.Sensors.IonChamber, Me.DeviceType))
                ' DD
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                ' The DD group mirrors the IC group item for item, differing only in the DoseDiode
                ' sensor.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DosePermAs, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                ' Multi tab (just repeat the above items)
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                ' HVL is taken only from the Multi sensor. Unlike KVAverage and Dose, no other
                ' sensor in this list supplies it.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.HVL, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))

                ' mA tab
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Current, AccuGold.Definitions.Sensors.mA, Me.DeviceType))
                ' Current and CurrentRate come from the mA sensor.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.CurrentRate, AccuGold.Definitions.Sensors.mA, Me.DeviceType))
                ' TotalPulseCount is grouped with the mA items but comes from the Digitizer
                ' sensor. The Empty/Null triple after it is a placeholder that brings the count
                ' from fifteen to sixteen.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))

                'Last one would be empty
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Empty, AccuGold.Definitions.Sensors.Null, Me.DeviceType))
            End With
            ' The size is set after the items are added: 4 × 4 = 16 slots, matching the sixteen
            ' entries above. Adding an item without removing another, or changing either number
            ' alone, breaks that match.
            profileData.ColumnCount = 4
            profileData.RowCount = 4
            Dim result As Obdedex.MeasurementFramework.Profiles.ViewingProfile
            ' Items and size are all set before the data is handed to the ViewingProfile
            ' constructor, and the method makes no changes to the data afterwards.
            result = New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)
            Return result
        End Function

        ' AGMS - IC/DD, Clamp, and Dynalyzer Fluoro Profile
        Protected Overrides Function ProfileForAgmsICDDClampAndDynalyzerFluro() As Obdedex.MeasurementFramework.Profiles.ViewingProfile
            ' This is the fluoroscopy form of the IC profile. The header, Multi and mA groups are
            ' the same as in the general form, but DosePerPulse replaces DosePermAs for IC and DD,
            ' and PulseRate replaces the trailing Empty. The count therefore stays at 3 + 3 + 3 +
            ' 3 + 4 = 16.
            Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KiloVoltPeak, AccuGold.Definitions.Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))

                ' IC
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.IonChamber, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.IonChamber, Me.DeviceType))
                ' DosePerPulse here and on the DD line below is the only per-group change from the
                ' general IC profile.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DosePerPulse, AccuGold.Definitions.Sensors.IonChamber, Me.DeviceType))
                ' DD
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DosePerPulse, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                ' Multi tab (just repeat the above items)
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                ' The Multi group is the same three items as in the general profile, so the grid
                ' position of every later entry is unchanged.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.HVL, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))

                ' mA tab
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Current, AccuGold.Definitions.Sensors.mA, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.CurrentRate, AccuGold.Definitions.Sensors.mA, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))
                ' PulseRate takes the sixteenth slot that the general IC profile fills with Empty.
                ' It uses the Digitizer sensor, as the DAP fluoroscopy profile does.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.PulseRate, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))
            End With
            ' The list has sixteen entries and no placeholder, filling 4 columns × 4 rows.
            profileData.ColumnCount = 4
            profileData.RowCount = 4
            Dim result As Obdedex.MeasurementFramework.Profiles.ViewingProfile
            result = New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)
            Return result
        End Function

        ' AGMS - IC/DD, Clamp, and Dynalyzer Mammo Profile
        Protected Overrides Function ProfileForAgmsICDDClampAndDynalyzerMammo() As Obdedex.MeasurementFramework.Profiles.ViewingProfile
            ' This is the mammography form of the IC profile. IC and DD each keep only Dose and
            ' DoseRate, and the freed slots go to Filtration in the Multi group and to two
            ' snapshot items. The count is 3 + 2 + 2 + 1 + 4 + 2 + 2 = 16.
            Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KiloVoltPeak, AccuGold.Definitions.Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))
                ' IC
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.IonChamber, Me.DeviceType))
                ' No DosePermAs or DosePerPulse is added for IC here, and none for DD below.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.IonChamber, Me.DeviceType))
                ' DD
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                ' TotalPulseCount sits right after the DD group here, rather than with the mA
                ' items as in the general and fluoroscopy IC profiles. It is still the same
                ' Digitizer triple.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))
                ' Multi tab (just repeat the above items)
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.HVL, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                ' Filtration on the Multi sensor appears only in the two mammography profiles of
                ' this class.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Filtration, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))

                ' mA tab
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Current, AccuGold.Definitions.Sensors.mA, Me.DeviceType))
                ' The mA group has only Current and CurrentRate here, because TotalPulseCount was
                ' placed earlier in the list.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.CurrentRate, AccuGold.Definitions.Sensors.mA, Me.DeviceType))

                ' Snapshot tab
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TubeAnode, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                ' Both snapshot items, TubeAnode and TubeFilter, use the Multi sensor and appear
                ' only in the two mammography profiles.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TubeFilter, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
            End With
            ' Sixteen entries with no Empty padding fill the 4 × 4 size.
            profileData.ColumnCount = 4
            profileData.RowCount = 4
            Dim result As Obdedex.MeasurementFramework.Profiles.ViewingProfile
            result = New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)
            Return result
        End Function

#End Region

#Region "Profiles for Dap"

        ' AGMS - DAP/DD, Clamp, and Dynalyzer Profile
        Protected Overrides Function ProfileForAgmsDapDDClampAndDynalyzer() As Obdedex.MeasurementFramework.Profiles.ViewingProfile
            ' This is the general DAP profile. Two DAPChamber items, DoseAreaProduct and
            ' DoseAreaProductRate, take the place of the three ion chamber items, and the DD group
            ' keeps DosePermAs as in the general IC profile. Two Empty/Null placeholders make up
            ' the count: 3 + 1 + 2 + 3 + 3 + 3 + 1 = 16.
            Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KiloVoltPeak, AccuGold.Definitions.Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))

                ' This placeholder is the fourth entry, between the header items and the DAP
                ' chamber group. Removing it shifts every later entry up one place and leaves
                ' fifteen entries for sixteen slots.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Empty, AccuGold.Definitions.Sensors.Null, Me.DeviceType))

                ' Dap Chamber
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPChamber, Me.DeviceType))
                ' The DAP chamber supplies two items where the ion chamber supplies three, which
                ' is the shortfall the placeholder above covers.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPChamber, Me.DeviceType))
                ' DD
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                ' DD keeps DosePermAs here, matching the general IC profile, so the DD and Multi
                ' groups of the two general profiles list the same items.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DosePermAs, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                ' Multi tab (just repeat the above items)
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                ' This is the same three-item Multi group as the general IC profile, with no
                ' Filtration.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.HVL, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))

                ' mA tab
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Current, AccuGold.Definitions.Sensors.mA, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.CurrentRate, AccuGold.Definitions.Sensors.mA, Me.DeviceType))
                ' TotalPulseCount again comes from the Digitizer. The Empty/Null added after it,
                ' under the snapshot heading, is this profile's second placeholder.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))

                ' Snapshot tab
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Empty, AccuGold.Definitions.Sensors.Null, Me.DeviceType))
            End With
            ' Sixteen entries, two of them Empty, fill the 4 × 4 size.
            profileData.ColumnCount = 4
            profileData.RowCount = 4
            Dim result As Obdedex.MeasurementFramework.Profiles.ViewingProfile
            result = New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)
            Return result
        End Function

        ' AGMS - DAP/DD, Clamp, and Dynalyzer Fluoro Profile
        Protected Overrides Function ProfileForAgmsDapDDClampAndDynalyzerFluro() As Obdedex.MeasurementFramework.Profiles.ViewingProfile
            ' This is the fluoroscopy form of the DAP profile. It keeps the fourth-slot
            ' placeholder and uses DosePerPulse in place of DosePermAs for DD. PulseRate replaces
            ' the trailing Empty, leaving one placeholder and a count of 3 + 1 + 2 + 3 + 3 + 4 =
            ' 16.
            Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KiloVoltPeak, AccuGold.Definitions.Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))

                ' This placeholder is the only one left in this profile. Removing it would leave
                ' fifteen entries.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Empty, AccuGold.Definitions.Sensors.Null, Me.DeviceType))

                ' Dap Chamber
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPChamber, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPChamber, Me.DeviceType))
                ' DD
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                ' DosePerPulse is added only for DD here, since the DAP chamber group has no
                ' per-pulse item.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DosePerPulse, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                ' Multi tab (just repeat the above items)
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                ' The Multi group is unchanged from the general DAP profile.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.HVL, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))

                ' mA tab
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Current, AccuGold.Definitions.Sensors.mA, Me.DeviceType))
                ' The mA group plus the two Digitizer items after it give four entries, one more
                ' than the general DAP profile, because PulseRate is added.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.CurrentRate, AccuGold.Definitions.Sensors.mA, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))
                ' PulseRate here is tied to the Digitizer, as the IC fluoroscopy profile
                ' ties it. Since the triples match in sensor, they identify the same
                ' item.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.PulseRate, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))
            End With
            ' Sixteen entries, one of them Empty, fill the 4 × 4 size.
            profileData.ColumnCount = 4
            profileData.RowCount = 4
            Dim result As Obdedex.MeasurementFramework.Profiles.ViewingProfile
            result = New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)
            Return result
        End Function

        ' AGMS - DAP/DD, Clamp, and Dynalyzer Mammo Profile
        Protected Overrides Function ProfileForAgmsDapDDClampAndDynalyzerMammo() As Obdedex.MeasurementFramework.Profiles.ViewingProfile
            ' This is the mammography form of the DAP profile. TotalPulseCount takes the fourth
            ' slot that the other two DAP profiles leave Empty, DD drops to Dose and DoseRate, and
            ' the Multi group gains Filtration. No placeholder is needed: 4 + 2 + 2 + 4 + 2 + 2 =
            ' 16.
            Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KiloVoltPeak, AccuGold.Definitions.Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))
                ' TotalPulseCount joins the header group here. It is the same Digitizer triple
                ' that the other profiles place elsewhere.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, Me.DeviceType))

                ' Dap Chamber
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPChamber, Me.DeviceType))
                ' The DAP chamber items are unchanged across all three DAP profiles.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPChamber, Me.DeviceType))
                ' DD
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                ' As in the IC mammography profile, DD has neither a per-mAs item nor a per-pulse
                ' item.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.DoseDiode, Me.DeviceType))
                ' Multi tab (just repeat the above items)
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.HVL, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                ' Filtration fills the slot that the DD group gave up, keeping the Multi group at
                ' four items as in the IC mammography profile.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Filtration, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))

                ' mA tab
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Current, AccuGold.Definitions.Sensors.mA, Me.DeviceType))
                ' As in the IC mammography profile, the mA group holds only the two mA-sensor
                ' items.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.CurrentRate, AccuGold.Definitions.Sensors.mA, Me.DeviceType))

                ' Snapshot tab
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TubeAnode, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
                ' Both snapshot items use the Multi sensor, the same as in the IC mammography
                ' profile.
                .Add(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TubeFilter, AccuGold.Definitions.Sensors.Multi, Me.DeviceType))
            End With
            ' Sixteen entries with no Empty placeholder fill the 4 × 4 size.
            profileData.ColumnCount = 4
            profileData.RowCount = 4
            Dim result As Obdedex.MeasurementFramework.Profiles.ViewingProfile
            result = New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)
            Return result
        End Function

#End Region

    End Class
End Namespace
