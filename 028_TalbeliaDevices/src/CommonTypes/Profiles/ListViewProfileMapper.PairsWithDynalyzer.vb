' Builds the automatic viewing profile for each sensor set-up that pairs the Dynalyzer with a dose
' or DAP sensor, by overriding the ProfileMapper hooks. Each method makes a new
' ViewingProfileData, lets AddBasicDigitizerItems seed it, and then appends
' MeasurementItemIdentifierTriple entries, each naming an item type, the sensor that yields it and
' DeviceType. The order of the Add calls sets each item's position in the profile's list. The
' Fluro variants repeat their base profile and add per-pulse items and PulseRate. Each result is
' wrapped in a ViewingProfile and returned.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
Partial Public Class ListViewProfileMapper
	Inherits ProfileMapper

#Region "Fields"

#End Region

	''' <summary>
	''' Profile for a DAP chamber, clamp and Dynalyzer. The Dynalyzer gives the three kV values, the
	''' Digitizer gives FWHM and total pulse count, the DAP chamber gives DAP and DAP rate, and the
	''' mA sensor gives current and current rate.
	''' </summary>
	Protected Overrides Function ProfileForDapClampAndDynalyzer() As ViewingProfile
		' Every method here passes the same AutomaticProfileName and AutomaticProfileGuid, so all
		' six set-ups yield a profile with one shared name and identifier and differ only in their
		' items.
		Dim LProfile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
		' Every method calls this helper on its fresh profile, so a change to it alters the start
		' of all six profiles at once.
		AddBasicDigitizerItems(LProfile)
		' Items added below follow whatever AddBasicDigitizerItems already put in, in the order
		' added.
		With LProfile.Items
			'Add KV Values
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
			' Each triple ties an item type to one sensor. The same item type under two sensors is
			' two separate entries, as Dose is further down for IonChamber and DoseDiode.
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

			'FWHM from Digitizer
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

			'Add DAP Values
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
			' The DAP rate is paired with the DAP value from the same chamber, and the two stay
			' next to each other in the list.
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

			'Add Others
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
			' Current and CurrentRate from the mA sensor appear only in the three Clamp profiles.
			' The ICDD and DapDD profiles without a clamp leave them out.
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
			' UserComment is bound to Sensors.Null because no measuring sensor produces it. It is
			' the last entry in every profile in this file.
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
		End With
		' All items are added before the data is wrapped and returned.
		Return New ViewingProfile(LProfile)
	End Function

	''' <summary>
	''' Fluro form of the DapClamp profile. It keeps the same items and adds DAP per pulse and the
	''' Digitizer PulseRate.
	''' </summary>
	Protected Overrides Function ProfileForDapClampAndDynalyzerFluro() As ViewingProfile
		Dim LProfile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
		AddBasicDigitizerItems(LProfile)
		With LProfile.Items
			'Add KV Values
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

			'FWHM from Digitizer
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

			'Add DAP Values
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
			' Per-pulse values are added only in the Fluro variants, next to their sensor's total
			' and rate items.
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))

			'Add Others
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
			' PulseRate, added just above, heads the Others group only in the Fluro variants. The
			' non-Fluro profiles start that group at TotalPulseCount.
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
		End With
		Return New ViewingProfile(LProfile)
	End Function

	''' <summary>
	''' Profile for an ion chamber, dose diode and Dynalyzer. Dose and dose rate come from both the
	''' ion chamber and the dose diode, and no mA items are included.
	''' </summary>
	Protected Overrides Function ProfileForICDDAndDynalyzer() As ViewingProfile
		Dim LProfile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
		AddBasicDigitizerItems(LProfile)
		With LProfile.Items
			'Add KV Values
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

			'FWHM from Digitizer
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

			'Add IonChamber
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))

			'Add Others
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
			' Dose and DoseRate appear a second time here, and only the sensor field of the triple
			' tells them apart from the IonChamber entries.
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
		End With
		Return New ViewingProfile(LProfile)
	End Function

	''' <summary>
	''' Fluro form of the ICDD profile. It adds DosePerPulse for both the ion chamber and the dose
	''' diode, plus PulseRate.
	''' </summary>
	Protected Overrides Function ProfileForICDDAndDynalyzerFluro() As ViewingProfile
		Dim LProfile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
		AddBasicDigitizerItems(LProfile)
		With LProfile.Items
			'Add KV Values
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

			'FWHM from Digitizer
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

			'Add IonChamber
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))

			'Add Others
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
			' The dose diode gets the same three items as the ion chamber, in the same order, so
			' both sensors' blocks line up.
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
		End With
		Return New ViewingProfile(LProfile)
	End Function

	''' <summary>
	''' Profile for a DAP chamber, dose diode and Dynalyzer. It has the DAP items of the DapClamp
	''' profile, but dose diode dose and rate take the place of the mA current items.
	''' </summary>
	Protected Overrides Function ProfileForDapDDAndDynalyzer() As ViewingProfile
		Dim LProfile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
		AddBasicDigitizerItems(LProfile)
		With LProfile.Items
			'Add KV Values
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

			'FWHM from Digitizer
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

			'Add DAP Values
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

			'Add Others
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
		End With
		Return New ViewingProfile(LProfile)
	End Function

	''' <summary>
	''' Fluro form of the DapDD profile. It adds DAP per pulse, PulseRate and dose diode
	''' DosePerPulse.
	''' </summary>
	Protected Overrides Function ProfileForDapDDAndDynalyzerFluro() As ViewingProfile
		Dim LProfile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
		AddBasicDigitizerItems(LProfile)
		With LProfile.Items
			'Add KV Values
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

			'FWHM from Digitizer
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

			'Add DAP Values
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))

			'Add Others
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
			' In this set-up the per-pulse values come from two sensors: DAP per pulse from the
			' DAP chamber above and dose per pulse from the dose diode here.
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
		End With
		Return New ViewingProfile(LProfile)
	End Function

	''' <summary>
	''' Profile for an ion chamber, dose diode, clamp and Dynalyzer. It is the only profile here
	''' with DosePermAs, and it has no Fluro variant, no PulseRate and no per-pulse items.
	''' </summary>
	Protected Overrides Function ProfileForICDDClampAndDynalyzer() As ViewingProfile
		Dim LProfile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
		AddBasicDigitizerItems(LProfile)
		With LProfile.Items
			'Add KV Values
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

			'FWHM from Digitizer
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

			'Add IonChamber
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
			' DosePermAs is added for both dose sensors, here and in the DoseDiode block below. In
			' both places it sits beside the mA current items that only the Clamp set-ups carry.
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))

			'Add DoseDiode
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

			'Add Current
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
			' Unlike the DapClamp profiles, current items come before TotalPulseCount here, so the
			' pulse count lands later in this list.
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

			'Add Others
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
			.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
		End With
		' The result is returned with the same name and identifier as every other profile built in
		' this file.
		Return New ViewingProfile(LProfile)
	End Function

End Class
End Namespace
