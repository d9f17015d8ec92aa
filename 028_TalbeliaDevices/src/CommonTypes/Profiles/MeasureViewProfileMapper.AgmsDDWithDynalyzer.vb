' Builds the automatic viewing profiles for six sensor combinations. Each override fills a
' ViewingProfileData with an ordered list of item, sensor and device triples, then sets the size
' of its grid. Every method uses the same inherited profile name and GUID, so the lists and the
' column counts are the only things that differ between them. In each method the number of triples
' equals ColumnCount times RowCount: 12 for a 3 by 4 grid and 16 for a 4 by 4 grid. Empty entries
' from the Null sensor count toward that total.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
	Partial Public Class MeasureViewProfileMapper
		Inherits ProfileMapper

		Protected Overrides Function ProfileForAgmsDDAndDynalyzer() As ViewingProfile

			' New Guid parses the inherited string constant, so a malformed value would throw
			' FormatException here, before any items are added.
			Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

			' Each Add appends to Items, so the order of these lines is the order the profile
			' stores. The third field is the mapper's DeviceType for every entry.
			With profileData.Items

				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
				' Empty with the Null sensor fills one position without naming a reading. It
				' brings this list to 12 entries, which matches the 3 by 4 grid set below.
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
				' KVAverage appears a second time here with the Multi sensor. Because the triple
				' includes the sensor, this is a separate entry from the Dynalyzer one above, and
				' the same holds for Dose and DoseRate.
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))

			End With

			' 3 columns by 4 rows gives 12 cells, one for each triple added above. Adding or
			' removing an item means revisiting these two counts.
			profileData.ColumnCount = 3
			profileData.RowCount = 4

			' The filled data object is handed to ViewingProfile, and the local variable goes out
			' of scope on return.
			Return New ViewingProfile(profileData)

		End Function

		''' <summary>
		''' Follows the same pattern as the profile above but adds TotalPulseCount, PulseRate and
		''' two DosePerPulse items, reaching 16 triples.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDDAndDynalyzerFluro() As ViewingProfile

			Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

			With profileData.Items

				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
				' The Empty placeholder sits fourth here rather than sixth as in the 12-item list,
				' so KVPPV and FullWidthHalfMax come after it instead of before it.
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))

			End With

			' Four columns are needed because 16 triples are listed: 4 x 4 = 16, with RowCount
			' unchanged at 4.
			profileData.ColumnCount = 4
			profileData.RowCount = 4

			Return New ViewingProfile(profileData)

		End Function

		''' <summary>
		''' Compared with the list before it, this one drops PulseRate and both DosePerPulse items
		''' and adds Filtration, TubeAnode and TubeFilter, all from the Multi sensor. The total
		''' stays at 16.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDDAndDynalyzerMammo() As ViewingProfile

			Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

			With profileData.Items

				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))

			End With

			' Still 16 triples, so the grid stays at 4 by 4.
			profileData.ColumnCount = 4
			profileData.RowCount = 4

			Return New ViewingProfile(profileData)

		End Function

		''' <summary>
		''' Compared with ProfileForAgmsDDAndDynalyzer, this list drops KVPPV, FullWidthHalfMax, the
		''' Empty placeholder and Multi DoseRate. It adds TotalPulseCount, Current, CurrentRate and
		''' DosePermAs, so the count stays at 12.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDDClampAndDynalyzer() As ViewingProfile

			Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

			With profileData.Items

				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
				' Current and CurrentRate are taken from the mA sensor, while DosePermAs on the
				' line after them comes from DoseDiode.
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

			End With

			' The 12 triples here, none of them Empty, match the 3 by 4 size.
			profileData.ColumnCount = 3
			profileData.RowCount = 4

			Return New ViewingProfile(profileData)

		End Function

		''' <summary>
		''' Sixteen items, including one Empty placeholder. DosePerPulse is listed for both the
		''' Multi and DoseDiode sensors, and PulseRate comes last.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDDClampAndDynalyzerFluro() As ViewingProfile

			Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

			With profileData.Items

				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))

			End With

			' 16 triples, so 4 columns by 4 rows.
			profileData.ColumnCount = 4
			profileData.RowCount = 4

			Return New ViewingProfile(profileData)

		End Function

		''' <summary>
		''' This list has the same 16-item size as the other Mammo list but adds the Current,
		''' CurrentRate and DosePermAs items. KVPPV, FullWidthHalfMax and Multi DoseRate are left
		''' out.
		''' </summary>
		Protected Overrides Function ProfileForAgmsDDClampAndDynalyzerMammo() As ViewingProfile

			Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

			With profileData.Items

				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
				' This Empty entry is the only placeholder in this list and counts as one of the
				' 16.
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

				' TotalPulseCount is the sixteenth entry, after the blank line. Removing it would
				' leave 15 triples for a 4 by 4 grid.
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

			End With

			' 4 x 4 = 16 matches the triples added above.
			profileData.ColumnCount = 4
			profileData.RowCount = 4

			Return New ViewingProfile(profileData)

		End Function

	End Class
End Namespace
