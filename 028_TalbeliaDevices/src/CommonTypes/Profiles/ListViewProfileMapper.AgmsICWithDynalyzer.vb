' Builds the automatic list-view viewing profiles for setups that pair a Dynalyzer with a dose
' detector: a dose-diode clamp, an ion chamber or a DAP chamber. Each override follows the same
' steps. It creates a ViewingProfileData with the shared automatic name and GUID, lets
' AddBasicDigitizerItems seed the common items, appends item/sensor/DeviceType triples, and wraps
' the data in a new ViewingProfile. Fluro variants add per-pulse and pulse-rate items, and mammo
' variants add filtration, anode and filter items. The methods read only the inherited DeviceType
' and the AutomaticProfile constants, so they can run in any order and each call returns a new
' profile.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports AGItemTypes = Talbelia.Devices.AccuGold.Definitions.ItemTypes
Imports AGSensors = Talbelia.Devices.AccuGold.Definitions.Sensors

Namespace CommonTypes.Profiles

	Partial Public Class ListViewProfileMapper
		Inherits ProfileMapper

		''' <summary>
		''' Dose-diode clamp fluoroscopy profile. It is the fullest profile in this file: per-pulse
		''' items from both Multi and DoseDiode, pulse rate, and the mA current items.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDDClampAndDynalyzerFluro() As ViewingProfile
			' Every method here builds its profile under the same name and GUID, so the profiles
			' differ only in their items. New Guid parses the constant string on each call and
			' throws if that string is not a valid GUID format.
			Dim result As New ViewingProfileData(ListViewProfileMapper.AutomaticProfileName, New Guid(ListViewProfileMapper.AutomaticProfileGuid))

			'This adds components common to most DigiPro profiles that are not shared with Pulse Power 
			Me.AddBasicDigitizerItems(result)
			' These items are appended after whatever AddBasicDigitizerItems put in, so they
			' follow the common items in the list, in the order written here.
			With result.Items
				' The three kV items are attributed to the Dynalyzer sensor. A triple with the
				' same item type but another sensor, such as KVAverage from Multi below, is a
				' separate entry, so both kV averages appear.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KiloVoltPeak, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVPPV, AGSensors.Dynalyzer, Me.DeviceType))
				' FullWidthHalfMax, PulseRate and TotalPulseCount are attributed to the Digitizer
				' sensor rather than the Dynalyzer.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.FullWidthHalfMax, AGSensors.Digitizer, Me.DeviceType))
				' Multi-sensor items. Here they sit between the Dynalyzer group and the DoseDiode
				' group, while the ion-chamber and DAP profiles put them after TotalPulseCount.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Dose, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DosePerPulse, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.HVL, AGSensors.Multi, Me.DeviceType))
				' Dose readings from the diode clamp. Dose, DoseRate and DosePerPulse each appear
				' here and from Multi, as distinct triples.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Dose, AGSensors.DoseDiode, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DoseRate, AGSensors.DoseDiode, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DosePerPulse, AGSensors.DoseDiode, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.PulseRate, AGSensors.Digitizer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.TotalPulseCount, AGSensors.Digitizer, Me.DeviceType))

				'Items for when HV is present (ExternalHV is included)
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Current, AGSensors.mA, Me.DeviceType))
				' mA current items appear only in the two dose-diode clamp profiles in this file.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.CurrentRate, AGSensors.mA, Me.DeviceType))

				' DosePermAs is attributed to DoseDiode but grouped after the mA items.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DosePermAs, AGSensors.DoseDiode, Me.DeviceType))
				' In all seven profiles in this file, UserComment with the Null sensor is the last
				' item added.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.UserComment, AGSensors.Null, Me.DeviceType))
			End With

			' ViewingProfile is constructed from the filled data object, so every item must be
			' added before this point.
			Return New ViewingProfile(result)
		End Function

		''' <summary>
		''' Dose-diode clamp mammography profile. Compared with the fluoro variant, it drops
		''' DosePerPulse and PulseRate and adds filtration, anode and filter items from Multi.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDDClampAndDynalyzerMammo() As ViewingProfile
			Dim result As New ViewingProfileData(ListViewProfileMapper.AutomaticProfileName, New Guid(ListViewProfileMapper.AutomaticProfileGuid))

			'This adds components common to most DigiPro profiles that are not shared with Pulse Power 
			Me.AddBasicDigitizerItems(result)
			' Item order matches the fluoro profile up to HVL. After that, the filtration group
			' comes before the DoseDiode items.
			With result.Items
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KiloVoltPeak, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVPPV, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.FullWidthHalfMax, AGSensors.Digitizer, Me.DeviceType))
				' KVAverage, Dose and HVL from Multi are the only Multi measurements besides the
				' filtration group. Neither mammo profile adds DosePerPulse from Multi.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Dose, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.HVL, AGSensors.Multi, Me.DeviceType))

				'Add DigiPro filtration items
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Filtration, AGSensors.Multi, Me.DeviceType))
				' TubeAnode and TubeFilter are paired with Filtration from the same Multi sensor,
				' and the two mammo profiles keep them in this order.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.TubeAnode, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.TubeFilter, AGSensors.Multi, Me.DeviceType))

				' DoseDiode contributes dose and rate here but no per-pulse value, in line with
				' the absence of PulseRate in this profile.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Dose, AGSensors.DoseDiode, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DoseRate, AGSensors.DoseDiode, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.TotalPulseCount, AGSensors.Digitizer, Me.DeviceType))

				'Items for when HV is present (ExternalHV is included)
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Current, AGSensors.mA, Me.DeviceType))
				' The mA items and DosePermAs match the fluoro variant, so both dose-diode clamp
				' profiles keep the same current-related tail.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.CurrentRate, AGSensors.mA, Me.DeviceType))

				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DosePermAs, AGSensors.DoseDiode, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.UserComment, AGSensors.Null, Me.DeviceType))
			End With

			Return New ViewingProfile(result)
		End Function

		''' <summary>
		''' Ion-chamber profile without the fluoro or mammo additions. Dose comes from IonChamber
		''' and Multi, and there are no mA or DosePermAs items.
		''' </summary>
		Protected Overrides Function ProfileForAgmsICAndDynalyzer() As ViewingProfile
			Dim result As New ViewingProfileData(ListViewProfileMapper.AutomaticProfileName, New Guid(ListViewProfileMapper.AutomaticProfileGuid))

			'This adds components common to most DigiPro profiles that are not shared with Pulse Power 
			Me.AddBasicDigitizerItems(result)
			With result.Items
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KiloVoltPeak, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVPPV, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.FullWidthHalfMax, AGSensors.Digitizer, Me.DeviceType))
				' Ion-chamber dose and rate are placed between FullWidthHalfMax and
				' TotalPulseCount, ahead of the Multi items.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Dose, AGSensors.IonChamber, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DoseRate, AGSensors.IonChamber, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.TotalPulseCount, AGSensors.Digitizer, Me.DeviceType))
				' Multi items come after TotalPulseCount in this profile and in the other
				' ion-chamber and DAP profiles.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Dose, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.HVL, AGSensors.Multi, Me.DeviceType))

				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.UserComment, AGSensors.Null, Me.DeviceType))
			End With

			Return New ViewingProfile(result)
		End Function

		''' <summary>
		''' Ion-chamber fluoroscopy profile. It extends the base ion-chamber list with DosePerPulse
		''' from IonChamber and Multi plus PulseRate from the Digitizer.
		''' </summary>
		Protected Overrides Function ProfileForAgmsICAndDynalyzerFluro() As ViewingProfile
			Dim result As New ViewingProfileData(ListViewProfileMapper.AutomaticProfileName, New Guid(ListViewProfileMapper.AutomaticProfileGuid))

			' The same common seeding as the other profiles runs first, so the items below follow
			' it in the list.
			Me.AddBasicDigitizerItems(result)
			With result.Items
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KiloVoltPeak, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVPPV, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.FullWidthHalfMax, AGSensors.Digitizer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Dose, AGSensors.IonChamber, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DoseRate, AGSensors.IonChamber, Me.DeviceType))
				' The per-pulse dose from the ion chamber sits directly after its dose rate.
				' PulseRate follows, so the Digitizer pulse items appear together.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DosePerPulse, AGSensors.IonChamber, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.PulseRate, AGSensors.Digitizer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.TotalPulseCount, AGSensors.Digitizer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Dose, AGSensors.Multi, Me.DeviceType))
				' DosePerPulse from Multi is inserted between Dose and HVL, the same position used
				' in the other two fluoro profiles.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DosePerPulse, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.HVL, AGSensors.Multi, Me.DeviceType))

				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.UserComment, AGSensors.Null, Me.DeviceType))
			End With

			Return New ViewingProfile(result)
		End Function

		''' <summary>
		''' Ion-chamber mammography profile: the base ion-chamber list plus the Multi filtration
		''' group, with no per-pulse or pulse-rate items.
		''' </summary>
		Protected Overrides Function ProfileForAgmsICAndDynalyzerMammo() As ViewingProfile
			Dim result As New ViewingProfileData(ListViewProfileMapper.AutomaticProfileName, New Guid(ListViewProfileMapper.AutomaticProfileGuid))

			'This adds components common to most DigiPro profiles that are not shared with Pulse Power 
			Me.AddBasicDigitizerItems(result)
			With result.Items
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KiloVoltPeak, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVPPV, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.FullWidthHalfMax, AGSensors.Digitizer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Dose, AGSensors.IonChamber, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DoseRate, AGSensors.IonChamber, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.TotalPulseCount, AGSensors.Digitizer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Dose, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.HVL, AGSensors.Multi, Me.DeviceType))

				'Add DigiPro filtration items
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Filtration, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.TubeAnode, AGSensors.Multi, Me.DeviceType))
				' The filtration group follows HVL and precedes UserComment, since this profile
				' has no detector items after the Multi block.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.TubeFilter, AGSensors.Multi, Me.DeviceType))

				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.UserComment, AGSensors.Null, Me.DeviceType))
			End With

			Return New ViewingProfile(result)
		End Function

		''' <summary>
		''' DAP-chamber profile. DoseAreaProduct and its rate from DAPChamber take the place that
		''' IonChamber dose items hold in the ion-chamber profile.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDapAndDynalyzer() As ViewingProfile
			Dim result As New ViewingProfileData(ListViewProfileMapper.AutomaticProfileName, New Guid(ListViewProfileMapper.AutomaticProfileGuid))

			'This adds components common to most DigiPro profiles that are not shared with Pulse Power 
			Me.AddBasicDigitizerItems(result)
			With result.Items
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KiloVoltPeak, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVPPV, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.FullWidthHalfMax, AGSensors.Digitizer, Me.DeviceType))
				' Both DAP items name the DAPChamber sensor. Dose in this profile comes only from
				' Multi.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DoseAreaProduct, AGSensors.DAPChamber, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DoseAreaProductRate, AGSensors.DAPChamber, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.TotalPulseCount, AGSensors.Digitizer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Dose, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.HVL, AGSensors.Multi, Me.DeviceType))

				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.UserComment, AGSensors.Null, Me.DeviceType))
			End With

			Return New ViewingProfile(result)
		End Function

		''' <summary>
		''' DAP-chamber fluoroscopy profile. It adds DoseAreaProductPerPulse, PulseRate and
		''' DosePerPulse from Multi to the base DAP list.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDapAndDynalyzerFluro() As ViewingProfile
			Dim result As New ViewingProfileData(ListViewProfileMapper.AutomaticProfileName, New Guid(ListViewProfileMapper.AutomaticProfileGuid))

			'This adds components common to most DigiPro profiles that are not shared with Pulse Power 
			Me.AddBasicDigitizerItems(result)
			With result.Items
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KiloVoltPeak, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVPPV, AGSensors.Dynalyzer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.FullWidthHalfMax, AGSensors.Digitizer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DoseAreaProduct, AGSensors.DAPChamber, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DoseAreaProductRate, AGSensors.DAPChamber, Me.DeviceType))
				' The per-pulse DAP value follows the DAP rate, mirroring how DosePerPulse follows
				' DoseRate in the ion-chamber fluoro profile.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DoseAreaProductPerPulse, AGSensors.DAPChamber, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.PulseRate, AGSensors.Digitizer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.TotalPulseCount, AGSensors.Digitizer, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.KVAverage, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.Dose, AGSensors.Multi, Me.DeviceType))
				' DosePerPulse from Multi again sits between Dose and HVL, matching the other
				' fluoro profiles.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.DosePerPulse, AGSensors.Multi, Me.DeviceType))
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.HVL, AGSensors.Multi, Me.DeviceType))

				' As in every profile here, UserComment with the Null sensor ends the list.
				.Add(New MeasurementItemIdentifierTriple(AGItemTypes.UserComment, AGSensors.Null, Me.DeviceType))
			End With

			' A new ViewingProfile is returned on each call, so callers don't share one instance
			' between calls.
			Return New ViewingProfile(result)
		End Function
	End Class
End Namespace
