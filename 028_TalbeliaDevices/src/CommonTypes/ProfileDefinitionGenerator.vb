Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Profiles

Namespace CommonTypes
	''' <summary>
	''' Generates some or all standard profiles.
	''' </summary>
	Public Class ProfileDefinitionGenerator

		''' <summary>
		''' Creates a new list-base profile (includes settings and does not store a current adhoc profile).
		''' </summary>
		Public Function CreateListBaseProfile() As AutoProfile
			Dim p As New ViewingProfileData("List Profile", New Guid("CF32E420-1A06-4CA9-B717-467851BAAD60"))

			' This uses AccuGoldDevice directly, not _deviceType. The constructor sets _deviceType
			' to the same value, so the items match those of the other profiles.
			AddGeneralDoseProfileSettings(p, DeviceTypes.AccuGoldDevice)

			Return New AutoProfile(p)
		End Function

		''' <summary>
		''' Creates a new adhoc or custom profile which then can be modified by the user.
		''' </summary>
		Public Function CreateNewCustomProfile() As CustomProfile
			' Unlike the built-in profiles, no fixed Guid is passed here, so every call creates a
			' distinct custom profile.
			Dim p As New ViewingProfileData("Custom Profile")

			AddGeneralDoseProfileSettings(p, DeviceTypes.AccuGoldDevice)

			Return New CustomProfile(p)
		End Function

		''' <summary>
		''' Creates a new auto logging profile.
		''' </summary>
		Public Function CreateAutoLoggingProfile() As ViewingProfile
			Dim p As New ViewingProfileData("Auto Log Profile", New Guid("B98B4E8C-0E52-4648-A610-D6FA5404FCFB"))

			GetAutoExportProfile(p, DeviceTypes.AccuGoldDevice)

			Return New ViewingProfile(p)
		End Function

		''' <summary>
		''' Creates a new profile definitiion generator.
		''' </summary>
		Public Sub New()

			' This is the only assignment of _deviceType, so every profile built through
			' _deviceType targets AccuGoldDevice.
			_deviceType = DeviceTypes.AccuGoldDevice

		End Sub

		''' <summary>
		''' Merges the current profiles with the existing ones.
		''' </summary>
		''' <param name="existingProfiles">The exsisting profiles.</param>
		Public Function MergeProfiles(ByVal existingProfiles As ViewingProfileCollection) As ViewingProfileCollection
			' No copy is made: the caller's collection is changed in place and the same instance
			' is returned.
			Dim result As ViewingProfileCollection = existingProfiles

			' Auto and special profiles are refreshed first. A custom profile is only added
			' afterwards, and only when none is left.
			UpdateAutoProfile(result)
			UpdateSpecialProfiles(result)
			AddNewCustomProfileIfNoneIsThere(result)

			Return result
		End Function

		''' <summary>
		''' Adds a new custom profile if the customer deleted all custom profiles.
		''' </summary>
		''' <remarks>
		''' Only used internally from ProfileGenerator.
		''' </remarks>
		Private Sub AddNewCustomProfileIfNoneIsThere(ByVal profiles As ViewingProfileCollection)
			' Is compares exact runtime types, so instances of classes derived from CustomProfile
			' do not count as custom profiles here.
			If profiles.Where(Function(p) p.GetType() Is GetType(CustomProfile)).Count = 0 Then
				profiles.Add(CreateNewCustomProfile)
			End If
		End Sub

		''' <summary>
		''' Updates or adds the auto profile.
		''' </summary>
		''' <remarks>
		''' Only used by ProfileGenerator.
		''' </remarks>
		Private Sub UpdateAutoProfile(ByVal profiles As ViewingProfileCollection)
			Dim profile As AutoProfile = CreateAutoProfile()
			ReplaceExistingWithCurrent(profiles, New ViewingProfile() {profile})
		End Sub

		''' <summary>
		''' Replaces existing profiles with the profiles provided in currentProfiles.
		''' </summary>
		''' <remarks>
		''' It also adds profiles of the currentProfiles list not present in existingProfiles.
		''' </remarks>
		Private Shared Sub ReplaceExistingWithCurrent(ByVal existingProfiles As ViewingProfileCollection, _
																		  ByVal currentProfiles As IEnumerable(Of ViewingProfile))
			For Each cp As ViewingProfile In currentProfiles
				' Matching relies on the equality that ViewingProfile defines for Contains and
				' IndexOf. A match is overwritten at the same index, so list order is kept. A
				' profile with no match is appended at the end.
				If Not existingProfiles.Contains(cp) Then
					existingProfiles.Add(cp)
				Else
					Dim index As Integer = existingProfiles.IndexOf(cp)
					existingProfiles(index) = cp
				End If
			Next
		End Sub

		''' <summary>
		''' Updates or adds all special profiles.
		''' </summary>
		''' <remarks>
		''' Only used by ProfileGenerator.
		''' </remarks>
		Private Sub UpdateSpecialProfiles(ByVal profiles As ViewingProfileCollection)
			Dim specialProfiles As ReadOnlyCollection(Of ViewingProfile) = CreateSpecialProfiles()
			ReplaceExistingWithCurrent(profiles, specialProfiles)
		End Sub

		''' <summary>
		''' Creates all special profiles.
		''' </summary>
		Private Function CreateSpecialProfiles() As ReadOnlyCollection(Of ViewingProfile)
			Dim profiles As New List(Of ViewingProfile)

			' This has the same six items as the automatic profile but a different name and Guid.
			profiles.Add(GetGeneralDoseProfile)

			' Add all special profiles here
			profiles.Add(GetGeAmxProfile)

			Return New ReadOnlyCollection(Of ViewingProfile)(profiles)
		End Function

		''' <summary>
		''' Creates the auto profile.
		''' </summary>
		Private Function CreateAutoProfile() As AutoProfile
			Dim p As New ViewingProfileData("Automatic Profile", New Guid("E2CF3D5B-3AF4-4D66-AACB-D2803BFD4BAE"))

			AddGeneralDoseProfileSettings(p, _deviceType)

			Return New AutoProfile(p)
		End Function

		''' <summary>
		''' Adds a general dose profile information.
		''' </summary>
		Private Shared Sub AddGeneralDoseProfileSettings(ByVal profile As ViewingProfileData, _
																		 ByVal deviceType As DeviceType)
			With profile.Items
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, deviceType))
			End With

			' A 3 x 2 grid gives 6 cells, one for each of the six items above. Keep the item count
			' and the grid in step.
			profile.ColumnCount = 3
			profile.RowCount = 2
		End Sub

		''' <summary>
		''' Adds the export logging profile information.
		''' </summary>
		Private Shared Sub GetAutoExportProfile(ByVal profile As ViewingProfileData, _
																		 ByVal deviceType As DeviceType)
			With profile.Items
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRepetitionPeriod, Sensors.Digitizer, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, deviceType))
			End With

			' A 4 x 5 grid gives 20 cells for the 19 items above, so one cell stays empty.
			profile.ColumnCount = 4
			profile.RowCount = 5
		End Sub

		''' <summary>
		''' Gets the general dose profile.
		''' </summary>
		''' <remarks>
		''' Replaced by a standard automatic profile
		''' </remarks>
		Public Function GetGeneralDoseProfile() As ViewingProfile
			Dim p As New ViewingProfileData("General Dose & Dose Rate", New Guid("6FD065F1-5CBD-46A9-BE73-4A0B3626FC50"))

			AddGeneralDoseProfileSettings(p, _deviceType)

			Return New ViewingProfile(p)
		End Function

		''' <summary>
		''' Gets the GE AMX profile.
		''' </summary>
		Public Function GetGeAmxProfile() As ViewingProfile
			Dim p As New ViewingProfileData("GE AMX", New Guid("ECD18E3E-6473-4862-A8D6-4C11F5E282D1"))

			With p.Items
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, _deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, _deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftPeakRippleFrequency, Sensors.Multi, _deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftZeroToPeakRipple, Sensors.Multi, _deviceType))
				.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, _deviceType))
			End With

			' A 3 x 3 grid gives 9 cells for the nine items above.
			p.ColumnCount = 3
			p.RowCount = 3

			Return New ViewingProfile(p)
		End Function

		Private ReadOnly _deviceType As DeviceType

	End Class
End Namespace
