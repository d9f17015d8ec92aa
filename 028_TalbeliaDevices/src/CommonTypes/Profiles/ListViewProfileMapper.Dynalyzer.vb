' Builds the default viewing profile for each supported sensor combination by overriding the base
' mapper's profile factory methods. Every method follows the same sequence. It creates a
' ViewingProfileData under the automatic profile name and GUID and lets AddBasicDigitizerItems
' seed it. It then appends a fixed series of triples, each pairing a measurement type with the
' sensor that produces it and the mapper's DeviceType, and wraps the data in a new ViewingProfile.
' Each call builds fresh objects, while all eight profiles carry the same name and GUID.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.CommonTypes

Namespace CommonTypes.Profiles

Partial Public Class ListViewProfileMapper
   Inherits ProfileMapper

#Region "Profile Creation Methods"

   ''' <summary>
   ''' Combines ion chamber, mA clamp, dose diode, multi sensor and DAPCheckPlus readings with
   ''' digitizer pulse data. After the basic digitizer items it appends 16 triples, ending with the
   ''' user comment.
   ''' </summary>
   Protected Overrides Function ProfileForAgmsICDDClampAndDapCheckFluro() As ViewingProfile
      ' The name and GUID come from shared members, so this profile carries the same identity as
      ' every other profile built in this class. A GUID value the Guid constructor cannot parse
      ' throws here, before any item is added.
      Dim AutomaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

      ' Runs before the With block, so the basic digitizer items sit ahead of the sensor-specific
      ' ones in Items.
      AddBasicDigitizerItems(AutomaticProfileData)

      With AutomaticProfileData.Items
         ' Each triple is keyed by item type and sensor together. The same ItemTypes value, such
         ' as Dose, can therefore appear once per sensor and still be a separate entry.
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

         ' Dose, DoseRate and DosePerPulse all come from the ion chamber here, whereas PulseRate
         ' is taken from the digitizer.
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))

         ' The multi sensor supplies KVAverage, Dose, DoseRate and HVL in this block. Its Dose and
         ' DoseRate are distinct triples from the ion chamber ones above.
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

         ' The user comment item carries Sensors.Null rather than a measuring sensor. Every
         ' profile in this class appends it as its last item.
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
      End With

      ' Wrapping happens only after the list is complete; nothing is added to AutomaticProfileData
      ' after this point.
      Return New ViewingProfile(AutomaticProfileData)
   End Function

   ''' <summary>
   ''' Same layout as the ion chamber fluoroscopy profile except that a DAP chamber replaces the ion
   ''' chamber. The DAP chamber's DoseAreaProduct and DoseAreaProductRate take the place of the
   ''' three ion chamber dose items, giving 15 appended triples instead of 16.
   ''' </summary>
   Protected Overrides Function ProfileForAgmsDapDDClampAndDapCheckFluro() As ViewingProfile
      Dim AutomaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

      AddBasicDigitizerItems(AutomaticProfileData)

      With AutomaticProfileData.Items
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

         ' Both DAPCheckPlus and DAPChamber report DoseAreaProduct and its rate; only the sensor
         ' field keeps the two readings apart.
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
      End With

      Return New ViewingProfile(AutomaticProfileData)
   End Function

   ''' <summary>
   ''' Mammography variant with ion chamber. It has no DAP or pulse items, and adds Filtration from
   ''' the multi sensor and DosePermAs from the ion chamber, for 13 appended triples in total.
   ''' </summary>
   Protected Overrides Function ProfileForAgmsICDDAndClampMammo() As ViewingProfile
      Dim AutomaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

      AddBasicDigitizerItems(AutomaticProfileData)

      With AutomaticProfileData.Items
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

         ' DosePermAs is taken from the ion chamber. The DAP mammography profile below has no such
         ' item.
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
      End With

      Return New ViewingProfile(AutomaticProfileData)
   End Function

   ''' <summary>
   ''' Mammography variant with DAP chamber, appending 12 triples. Compared with the ion chamber
   ''' version, it swaps the ion chamber dose pair for the DAP pair and omits DosePermAs. Filtration
   ''' also comes after the mA items rather than before them.
   ''' </summary>
   Protected Overrides Function ProfileForAgmsDapDDAndClampMammo() As ViewingProfile
      Dim AutomaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      AddBasicDigitizerItems(AutomaticProfileData)
      With AutomaticProfileData.Items
         ' DAP items lead this list, ahead of the multi sensor readings. In the ion chamber
         ' mammography profile, the multi sensor items come first instead.
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

      End With
      Return New ViewingProfile(AutomaticProfileData)
   End Function

   ''' <summary>
   ''' Dynalyzer alone, appending six triples. They cover the Dynalyzer's three kV measures, the
   ''' digitizer's FullWidthHalfMax and TotalPulseCount, and the user comment.
   ''' </summary>
   Protected Overrides Function ProfileForDynalyzer() As ViewingProfile
      Dim AutomaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

      AddBasicDigitizerItems(AutomaticProfileData)

      With AutomaticProfileData.Items
         ' All three kV items (KVAverage, KiloVoltPeak, KVPPV) come from Sensors.Dynalyzer, not
         ' Sensors.Multi as in the AGMS profiles.
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
         ' FullWidthHalfMax is attributed to the digitizer, not to the Dynalyzer.
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
      End With

      Return New ViewingProfile(AutomaticProfileData)
   End Function

   ''' <summary>
   ''' Extends the Dynalyzer-only list with the mA clamp pair, inserted after TotalPulseCount and
   ''' before the user comment, for 8 appended triples.
   ''' </summary>
   Protected Overrides Function ProfileForClampAndDynalyzer() As ViewingProfile
      Dim AutomaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

      AddBasicDigitizerItems(AutomaticProfileData)

      With AutomaticProfileData.Items
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

         ' Current and CurrentRate both come from Sensors.mA, the same sensor used for the clamp
         ' items in the AGMS profiles.
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
      End With

      Return New ViewingProfile(AutomaticProfileData)
   End Function

   ''' <summary>
   ''' Dynalyzer with dose diode, appending 8 triples. The diode's Dose and DoseRate sit between
   ''' FullWidthHalfMax and TotalPulseCount.
   ''' </summary>
   Protected Overrides Function ProfileForDDAndDynalyzer() As ViewingProfile
      Dim AutomaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

      AddBasicDigitizerItems(AutomaticProfileData)

      With AutomaticProfileData.Items
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))

         ' TotalPulseCount moves to just before the user comment here. The Dynalyzer-only and
         ' clamp profiles place it right after FullWidthHalfMax.
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
      End With

      Return New ViewingProfile(AutomaticProfileData)
   End Function

   ''' <summary>
   ''' Fluoroscopy form of the dose diode plus Dynalyzer profile, appending 10 triples. It adds
   ''' DosePerPulse from the diode and PulseRate from the digitizer to the previous layout, keeping
   ''' the same item order otherwise.
   ''' </summary>
   Protected Overrides Function ProfileForDDAndDynalyzerFluro() As ViewingProfile
      Dim AutomaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

      AddBasicDigitizerItems(AutomaticProfileData)

      With AutomaticProfileData.Items
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

         .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
         ' DosePerPulse comes from the dose diode in this profile, while the ion chamber
         ' fluoroscopy profile takes it from the ion chamber.
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
         .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
      End With

      Return New ViewingProfile(AutomaticProfileData)
   End Function

#End Region

End Class
End Namespace
