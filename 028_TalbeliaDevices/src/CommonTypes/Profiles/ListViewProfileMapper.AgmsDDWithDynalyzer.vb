' Builds the automatic list-view profiles for six probe combinations. Each profile lists
' measurement items as triples of item type, sensor and device type. Every override follows the
' same sequence. It creates profile data under the inherited automatic name and GUID, lets
' AddBasicDigitizerItems seed it, appends its own triples in a fixed order, then wraps the data in
' a new ViewingProfile. The overrides share no state beyond the inherited AutomaticProfileName,
' AutomaticProfileGuid and DeviceType members, so each call builds fresh objects. Because all six
' use the same name and GUID, the returned profile has the same identity whichever combination
' produced it.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Types

Imports ItemTypesAlias = Talbelia.Devices.AccuGold.Definitions.ItemTypes
Imports SensorsAlias = Talbelia.Devices.AccuGold.Definitions.Sensors


Namespace CommonTypes.Profiles

    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

	#Region "Constants"

	#End Region

	#Region "Protected Methods"

		''' <summary>
		''' Profile for the clamp plus Dynalyzer fluoroscopy case, with 14 triples after the basic
		''' items. It is the only clamp variant with PulseRate and a Multi DosePerPulse. The mA
		''' sensor supplies the current items and Multi supplies DosePermAs.
		''' </summary>
		Protected Overrides Function ProfileForAgmsClampAndDynalyzerFluro() As Obdedex.MeasurementFramework.Profiles.ViewingProfile
			' Every override builds its data from the same AutomaticProfileName and
			' AutomaticProfileGuid. If the GUID value is not a valid representation, the Guid
			' constructor throws before any item is added.
			Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
			' Seeding runs before the Add calls below, so the basic digitizer items sit ahead of
			' this method's triples in the collection.
			AddBasicDigitizerItems(profileData)

			' Local alias for the profile data's item collection; Collection(Of T) keeps insertion
			' order, so the sequence of Add calls is the sequence of items.
			Dim items As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

			' The three kV items from the Dynalyzer, followed by FullWidthHalfMax from the
			' Digitizer, form the common opening of all six profiles.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVAverage, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KiloVoltPeak, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVPPV, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.FullWidthHalfMax, SensorsAlias.Digitizer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.PulseRate, SensorsAlias.Digitizer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.TotalPulseCount, SensorsAlias.Digitizer, DeviceType))
			' KVAverage is listed a second time with the Multi sensor; the triple differs from the
			' Dynalyzer one only by sensor, so both readings become separate entries.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVAverage, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Dose, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DoseRate, SensorsAlias.Multi, DeviceType))
			' Current and CurrentRate come from the mA sensor, which only the clamp-based profiles
			' include.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Current, SensorsAlias.mA, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.CurrentRate, SensorsAlias.mA, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DosePermAs, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DosePerPulse, SensorsAlias.Multi, DeviceType))
			' UserComment has no physical source, so it is paired with the Null sensor; every
			' override appends it last.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.UserComment, SensorsAlias.Null, DeviceType))

			' The finished data is wrapped only after all items are in place, so nothing else sees
			' a partly filled profile from this method.
			Return New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)
		End Function

		''' <summary>
		''' Mammography variant of the clamp profile with 15 triples. Compared with the fluoroscopy
		''' one, it drops PulseRate and DosePerPulse and adds three tube-related items from Multi.
		''' </summary>
		Protected Overrides Function ProfileForAgmsClampAndDynalyzerMammo() As Obdedex.MeasurementFramework.Profiles.ViewingProfile
			Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
			AddBasicDigitizerItems(profileData)

			Dim items As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVAverage, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KiloVoltPeak, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVPPV, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.FullWidthHalfMax, SensorsAlias.Digitizer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.TotalPulseCount, SensorsAlias.Digitizer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVAverage, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Dose, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DoseRate, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Current, SensorsAlias.mA, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.CurrentRate, SensorsAlias.mA, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DosePermAs, SensorsAlias.Multi, DeviceType))
			' Filtration, TubeAnode and TubeFilter appear only in the two mammography profiles,
			' each time from the Multi sensor.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Filtration, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.TubeAnode, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.TubeFilter, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.UserComment, SensorsAlias.Null, DeviceType))

			Return New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)
		End Function

		''' <summary>
		''' Plain DD plus Dynalyzer profile, the shortest here with 12 triples. It has no mA items,
		''' and Dose and DoseRate are listed for both the DoseDiode and Multi sensors.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDDAndDynalyzer() As Obdedex.MeasurementFramework.Profiles.ViewingProfile
			Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
			AddBasicDigitizerItems(profileData)

			Dim items As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVAverage, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KiloVoltPeak, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVPPV, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.FullWidthHalfMax, SensorsAlias.Digitizer, DeviceType))
			' Dose and DoseRate are tied to the DoseDiode here and again to Multi below, giving
			' two entries per item type, told apart by sensor.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Dose, SensorsAlias.DoseDiode, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DoseRate, SensorsAlias.DoseDiode, DeviceType))
			' HVL comes only from Multi, in the three DD-without-clamp profiles and the DD clamp
			' profile alike.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.HVL, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVAverage, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Dose, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DoseRate, SensorsAlias.Multi, DeviceType))
			' In the DD profiles TotalPulseCount follows the Multi items, whereas the clamp
			' fluoroscopy and mammography profiles place it right after FullWidthHalfMax.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.TotalPulseCount, SensorsAlias.Digitizer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.UserComment, SensorsAlias.Null, DeviceType))

			Return New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)
		End Function

		''' <summary>
		''' Fluoroscopy variant of the DD profile with 15 triples. It extends the plain DD list with
		''' DosePerPulse for both DoseDiode and Multi, and with PulseRate just before
		''' TotalPulseCount.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDDAndDynalyzerFluro() As Obdedex.MeasurementFramework.Profiles.ViewingProfile
			Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
			AddBasicDigitizerItems(profileData)

			Dim items As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVAverage, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KiloVoltPeak, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVPPV, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.FullWidthHalfMax, SensorsAlias.Digitizer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Dose, SensorsAlias.DoseDiode, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DoseRate, SensorsAlias.DoseDiode, DeviceType))
			' The DoseDiode's DosePerPulse is inserted directly after its DoseRate, keeping the
			' diode items grouped.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DosePerPulse, SensorsAlias.DoseDiode, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.HVL, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVAverage, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Dose, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DoseRate, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DosePerPulse, SensorsAlias.Multi, DeviceType))
			' PulseRate sits next to TotalPulseCount so the two Digitizer pulse items stay
			' adjacent.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.PulseRate, SensorsAlias.Digitizer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.TotalPulseCount, SensorsAlias.Digitizer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.UserComment, SensorsAlias.Null, DeviceType))

			Return New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)
		End Function

		''' <summary>
		''' Mammography variant of the DD profile with 15 triples, equal to the plain DD list plus
		''' the three tube-related Multi items inserted before TotalPulseCount.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDDAndDynalyzerMammo() As Obdedex.MeasurementFramework.Profiles.ViewingProfile
			Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
			AddBasicDigitizerItems(profileData)

			Dim items As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVAverage, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KiloVoltPeak, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVPPV, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.FullWidthHalfMax, SensorsAlias.Digitizer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Dose, SensorsAlias.DoseDiode, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DoseRate, SensorsAlias.DoseDiode, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.HVL, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVAverage, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Dose, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DoseRate, SensorsAlias.Multi, DeviceType))
			' Same three tube-related items as the clamp mammography profile, placed after the
			' Multi dose items and before the pulse count.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Filtration, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.TubeAnode, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.TubeFilter, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.TotalPulseCount, SensorsAlias.Digitizer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.UserComment, SensorsAlias.Null, DeviceType))

			Return New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)
		End Function

		''' <summary>
		''' Profile combining the DD, the clamp and the Dynalyzer, with 14 triples. Multi supplies
		''' KVAverage, Dose and HVL but no DoseRate; DoseRate comes only from the DoseDiode.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDDClampAndDynalyzer() As Obdedex.MeasurementFramework.Profiles.ViewingProfile
			Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
			AddBasicDigitizerItems(profileData)

			Dim items As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVAverage, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KiloVoltPeak, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVPPV, SensorsAlias.Dynalyzer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.FullWidthHalfMax, SensorsAlias.Digitizer, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.KVAverage, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Dose, SensorsAlias.Multi, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.HVL, SensorsAlias.Multi, DeviceType))
			' The DoseDiode's dose items follow HVL here, after the Multi group, unlike the
			' DD-only profiles where they precede it.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Dose, SensorsAlias.DoseDiode, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DoseRate, SensorsAlias.DoseDiode, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.TotalPulseCount, SensorsAlias.Digitizer, DeviceType))
			' The mA current items appear here as in the clamp-only profiles, after
			' TotalPulseCount.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.Current, SensorsAlias.mA, DeviceType))
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.CurrentRate, SensorsAlias.mA, DeviceType))
			' DosePermAs is paired with the DoseDiode in this profile, while both clamp-only
			' profiles pair it with Multi.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.DosePermAs, SensorsAlias.DoseDiode, DeviceType))
			' Last entry, as in every other override; any new item should go above this line to
			' keep UserComment at the end.
			items.Add(New MeasurementItemIdentifierTriple(ItemTypesAlias.UserComment, SensorsAlias.Null, DeviceType))

			Return New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)
		End Function

	#End Region

    End Class

End Namespace
