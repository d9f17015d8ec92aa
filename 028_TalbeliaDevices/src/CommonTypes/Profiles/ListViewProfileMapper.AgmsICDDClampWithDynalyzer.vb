Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles

   Partial Public Class ListViewProfileMapper
      Inherits ProfileMapper

      ''' <summary>
      ''' Builds the profile for a DAP chamber paired with a dose diode on the mammography path.
      ''' Compared with ProfileForAgmsDapDDClampAndDynalyzer, it drops the diode DosePermAs and both
      ''' Sensors.mA entries, adds the three mammography items under Sensors.Multi, and moves
      ''' TotalPulseCount forward. It still ends up with 16 triples after the basic digitizer items
      ''' (16 - 3 + 3).
      ''' </summary>
      Protected Overrides Function ProfileForAgmsDapDDAndDynalyzerMammo() As ViewingProfile
         ' All five methods pass the same name and the same Guid built from AutomaticProfileGuid.
         ' The name and id therefore say nothing about which hardware combination produced the
         ' profile; only the Items list does.
         Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

         ' This runs before the With block, so whatever it puts into data.Items lands ahead of
         ' every sensor-specific entry added below.
         AddBasicDigitizerItems(data)

         ' Every triple below passes the same DeviceType, so within one profile the entries differ
         ' only by item type and sensor. No triple added in this method repeats another's pair of
         ' item type and sensor.
         With data.Items
            ' Each triple names a reading, the sensor it comes from and DeviceType. The same
            ' reading from two sensors is a separate entry, such as KVAverage from
            ' Sensors.Dynalyzer here and from Sensors.Multi below.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            ' These first four entries (three Dynalyzer readings, then FullWidthHalfMax) are
            ' identical, and in the same order, at the head of all five profiles.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            ' This reading is taken from Sensors.Digitizer, not the Dynalyzer, although it is
            ' grouped with the tube-voltage readings.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            ' With a DAP chamber, dose comes as DoseAreaProduct and DoseAreaProductRate, and no
            ' Sensors.IonChamber item appears in this profile.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            ' In this profile TotalPulseCount sits right after the DAP entries. The other four
            ' profiles add it later, just before UserComment, so the two orders differ if the list
            ' order is shown as is.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            ' Unlike the clamp variants, this profile lists no DosePermAs and no Sensors.mA
            ' readings.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))

            ' These three Sensors.Multi entries (KVAverage, Dose, HVL) are common to all five
            ' profiles. The two Mammo profiles append their extra items right after HVL, keeping
            ' the Sensors.Multi group contiguous.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            ' Filtration, TubeAnode and TubeFilter from Sensors.Multi appear only in the two Mammo
            ' profiles.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))

            ' This entry is tied to Sensors.Null rather than to a probe. Every profile here adds
            ' it last.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
         End With

         ' The data built above is not stored in any field here; it exists only inside the
         ' returned ViewingProfile.
         Return New ViewingProfile(data)
      End Function

      ''' <summary>
      ''' Each override builds a new ViewingProfileData, so separate calls share only the constant
      ''' id and name, never item lists.
      ''' </summary>
      Protected Overrides Function ProfileForAgmsICDDClampAndDynalyzer() As ViewingProfile
         ' This list is the base that the other profiles vary. The ICDD Mammo profile adds three
         ' Sensors.Multi items, giving 20 triples, and the Fluro profile adds four pulse items,
         ' giving 21. The DapDD clamp profile swaps the three ion chamber entries for two DAP
         ' entries, giving 16. Each list is written out separately, so a change here is not picked
         ' up by the others.
         Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

         AddBasicDigitizerItems(data)

         With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

            ' The ion chamber and the dose diode each get the same three readings (Dose, DoseRate,
            ' DosePermAs), so both dose sensors present matching rows.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))


            ' Sensors.Multi carries no DoseRate or DosePermAs here, unlike the ion chamber and
            ' diode groups just above.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

            ' Sensors.mA readings appear only in the profiles whose names contain Clamp.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

            ' TotalPulseCount follows the Sensors.mA pair here, as in every profile except the
            ' DapDD Mammo one.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
         End With

         Return New ViewingProfile(data)
      End Function

      ''' <summary>
      ''' Builds the plain ICDD clamp list with four more entries: DosePerPulse for the ion chamber,
      ''' the diode and Sensors.Multi, plus PulseRate from the digitizer. That gives 17 + 4 = 21
      ''' triples after the basic digitizer items, the longest list in this class.
      ''' </summary>
      Protected Overrides Function ProfileForAgmsICDDClampAndDynalyzerFluro() As ViewingProfile
         Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

         AddBasicDigitizerItems(data)

         With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            ' DosePerPulse, for each dose sensor, and PulseRate from the digitizer are listed only
            ' in this Fluro profile.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' For both the ion chamber and the diode, DosePerPulse goes between DoseRate and
            ' DosePermAs, so the two dose groups keep the same internal order.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))


            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            ' Sensors.Multi has no DoseRate entry, so its DosePerPulse follows Dose directly and
            ' precedes HVL.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

            ' PulseRate is placed directly ahead of TotalPulseCount, which keeps the two digitizer
            ' pulse readings next to each other near the end of the list.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
         End With

         Return New ViewingProfile(data)
      End Function

      ''' <summary>
      ''' Matches ProfileForAgmsICDDClampAndDynalyzer entry for entry, in the same order, with
      ''' Filtration, TubeAnode and TubeFilter inserted after HVL. That is 17 + 3 = 20 triples. A
      ''' change to the base clamp list has to be repeated here by hand.
      ''' </summary>
      Protected Overrides Function ProfileForAgmsICDDClampAndDynalyzerMammo() As ViewingProfile
         Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

         AddBasicDigitizerItems(data)

         With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            ' As in the DapDD Mammo profile, these three items come straight after HVL, in the
            ' same order: Filtration, TubeAnode, TubeFilter.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))

            ' The Sensors.mA pair stays in this Mammo profile because it is also a clamp profile;
            ' the DapDD Mammo profile, which is not, lists no Sensors.mA item.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
         End With

         Return New ViewingProfile(data)
      End Function

      ''' <summary>
      ''' Same as ProfileForAgmsICDDClampAndDynalyzer except that the ion chamber's Dose, DoseRate
      ''' and DosePermAs are replaced by DoseAreaProduct and DoseAreaProductRate from
      ''' Sensors.DAPChamber. That gives 17 - 3 + 2 = 16 triples, in the same order otherwise.
      ''' </summary>
      Protected Overrides Function ProfileForAgmsDapDDClampAndDynalyzer() As ViewingProfile
         Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

         AddBasicDigitizerItems(data)

         With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            ' As in the other DapDD profile, dose-area readings take the place of the ion chamber
            ' entries, but here the diode also keeps DosePermAs.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

            ' The Sensors.Multi group here is the plain three entries, with no mammography items,
            ' matching the ICDD clamp profile rather than the DapDD Mammo one.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

            ' TotalPulseCount follows the Sensors.mA pair here, as in the ICDD profiles, rather
            ' than following the DAP entries as it does in the DapDD Mammo profile.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
         End With

         Return New ViewingProfile(data)
      End Function

   End Class

End Namespace
