' Builds the fixed set of measurement viewing profiles for the AccuGold USB device type. Each
' public factory creates a fresh ViewingProfileData with a display name and, for the built-in
' profiles, a hard-coded Guid. It then appends MeasurementItemIdentifierTriple entries (item type,
' sensor, device type) in a fixed order, sometimes sets a column and row count, and wraps the data
' as an AutoProfile, ViewingProfile or CustomProfile. The only shared state is the read-only
' device type field, so the factories can be called in any order and never affect one another.
' Three factories take their item list and 2 by 3 grid from BuildGeneralDoseProfileSettings, while
' the list-style factories start with the standard hierarchical index item.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Reports
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles

Partial Public NotInheritable Class ProfileDefinitionGenerator

    ''' <summary>
    ''' Device type stamped into every device-specific triple below. The hierarchical index entries
    ''' use the framework's empty sensor and device instead, and CreateNewCustomProfile passes the
    ''' same DeviceTypes value directly rather than reading this field.
    ''' </summary>
    Private Shared ReadOnly _deviceType As DeviceType = DeviceTypes.AccuGoldUsbDevice

    ''' <summary>
    ''' Returns the automatic profile in the general dose layout: the same six items and 2 by 3 grid
    ''' as CreateGeneralDoseProfile, but named "Auto", with its own Guid, and wrapped as
    ''' AutoProfile.
    ''' </summary>
    Public Shared Function CreateAutoProfile() As AutoProfile

        ' The Guid is a literal, so every call yields a new data object that carries the same
        ' identity.
        Dim profile As New ViewingProfileData("Auto", New Guid("E2CF3D5B-3AF4-4D66-AACB-D2803BFD4BAE"))
        ' The builder appends to Items rather than replacing them, so it relies on this data
        ' object being freshly created and still empty.
        BuildGeneralDoseProfileSettings(profile, _deviceType)
        Dim automaticProfile As AutoProfile = New AutoProfile(profile)

        Return automaticProfile
    End Function

    ''' <summary>
    ''' List-style automatic profile with nine items led by the hierarchical index. No ColumnCount
    ''' or RowCount is set here, so both keep whatever ViewingProfileData gives them by default.
    ''' </summary>
    Public Shared Function CreateListAutoProfile() As AutoProfile

        Dim profile As New ViewingProfileData("Auto", New Guid("9BECFFF2-5B1B-4A81-A2A0-E57A86533584"))
        With profile.Items
            ' Built from framework-standard item, sensor and device types rather than _deviceType,
            ' so this entry is not tied to the AccuGold device.
            .Add(New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
            ' UserComment is paired with Sensors.Null instead of a measuring sensor but still
            ' carries the device type.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, _deviceType))
        End With

        Dim automaticProfile As AutoProfile = New AutoProfile(profile)

        Return automaticProfile
    End Function

    ''' <summary>
    ''' Same list as CreateListAutoProfile without StartTime and UserComment, which leaves seven
    ''' items. Like that list, it sets no grid dimensions.
    ''' </summary>
    Public Shared Function CreateCompanionListAutoProfile() As AutoProfile

        Dim profileData As New ViewingProfileData("Auto", New Guid("9BECFFF2-5B1B-4A81-A2A0-E57A86533584"))
        With profileData.Items
            .Add(New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
        End With

        Dim automaticProfile As AutoProfile = New AutoProfile(profileData)

        Return automaticProfile
    End Function

    ''' <summary>
    ''' Appends the six general dose items and sets a 2 by 3 grid. It never clears Items, so a
    ''' second call on the same object would hold twelve entries under the same six-cell grid. The
    ''' device type comes in as a parameter, so each caller chooses which device the triples name.
    ''' </summary>
    Private Shared Sub BuildGeneralDoseProfileSettings(ByVal profile As ViewingProfileData, ByVal deviceType As DeviceType)
        With profile.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, deviceType))
        End With

        ' 2 columns times 3 rows gives 6 cells, one for each item appended above. A seventh item
        ' would outnumber the cells unless these counts change too.
        profile.ColumnCount = 2
        profile.RowCount = 3
    End Sub

    ''' <summary>
    ''' Named "AGMS General", as is CreateListStandardProfile, but each has a different Guid, so the
    ''' name alone does not tell the two apart.
    ''' </summary>
    Public Shared Function CreateGeneralDoseProfile() As ViewingProfile

        Dim profile As New ViewingProfileData("AGMS General", New Guid("6FD065F1-5CBD-46A9-BE73-4A0B3626FC50"))
        BuildGeneralDoseProfileSettings(profile, _deviceType)
        Dim standardProfile As ViewingProfile = New ViewingProfile(profile)

        Return standardProfile
    End Function

    ''' <summary>
    ''' Nine items laid out on a 3 by 3 grid, adding ripple frequency and filtration entries to the
    ''' kV, dose and HVL readings.
    ''' </summary>
    Public Shared Function CreateGEAmxProfile() As ViewingProfile

        Dim profile As New ViewingProfileData("AGMS GE AMX", New Guid("ECD18E3E-6473-4862-A8D6-4C11F5E282D1"))
        With profile.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftPeakRippleFrequency, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, _deviceType))
        End With

        ' 3 times 3 gives 9 cells, matching the nine Add calls above.
        profile.ColumnCount = 3
        profile.RowCount = 3
        Dim standardProfile As ViewingProfile = New ViewingProfile(profile)

        Return standardProfile
    End Function

    ''' <summary>
    ''' Named "Custom" and built without a Guid argument. It is seeded with the general dose layout,
    ''' so a new custom profile starts with the same six items and 2 by 3 grid as the general one.
    ''' </summary>
    Public Shared Function CreateNewCustomProfile() As CustomProfile

        Dim profile As New ViewingProfileData("Custom")
        BuildGeneralDoseProfileSettings(profile, DeviceTypes.AccuGoldUsbDevice)
        Dim customProfile As CustomProfile = New CustomProfile(profile)

        Return customProfile
    End Function

    ''' <summary>
    ''' Same nine items, in the same order, as CreateListAutoProfile, but with a 2 by 3 grid set and
    ''' wrapped as ViewingProfile instead of AutoProfile.
    ''' </summary>
    Public Shared Function CreateListStandardProfile() As ViewingProfile

        Dim profile As New ViewingProfileData("AGMS General", New Guid("CF32E420-1A06-4CA9-B717-467851BAAD60"))
        With profile.Items
            .Add(New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, _deviceType))
        End With
        profile.ColumnCount = 2
        profile.RowCount = 3
        Dim standardProfile As ViewingProfile = New ViewingProfile(profile)

        Return standardProfile
    End Function


    ''' <summary>
    ''' Same nine items as the other list profiles, named "User Columns", built without a Guid and
    ''' with no grid dimensions set, and wrapped as CustomProfile.
    ''' </summary>
    Public Shared Function CreateListCustomProfile() As CustomProfile

        Dim profile As New ViewingProfileData("User Columns")
        With profile.Items
            .Add(New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, _deviceType))
        End With
        Dim customProfile As CustomProfile = New CustomProfile(profile)

        Return customProfile
    End Function

    ''' <summary>
    ''' Twenty-six items in two groups of twelve and fourteen, padded with ItemTypes.Empty
    ''' placeholders. No ColumnCount or RowCount is set.
    ''' </summary>
    Public Shared Function CreateNordicMsProfile() As ViewingProfile

        Dim profile As New ViewingProfileData("Nordic MS", New Guid("67C3A91A-A9FE-45BA-A1A8-0DC72935688B"))
        With profile.Items

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
            ' Empty entries with Sensors.Null take up positions in Items, so the measurements
            ' after them sit at fixed later indices. Removing or adding one shifts every entry
            ' that follows.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
            ' Current here and CurrentRate further down are the only entries in this class read
            ' from Sensors.mA.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, _deviceType))

            ' Unlike the list factories, which put the hierarchical index first, this profile
            ' places it thirteenth, at the head of the second group.
            .Add(New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.Multi, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.ErrorMessage, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, _deviceType))
            ' Filtration closes the second group. Together with CurrentRate above, it brings the
            ' second group to fourteen entries, two more than the first.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, _deviceType))
        End With

        ' Wrapped as ViewingProfile like the other built-in non-automatic profiles, and given back
        ' without any grid dimensions.
        Dim standardProfile As ViewingProfile
        standardProfile = New ViewingProfile(profile)
        Return standardProfile
    End Function

End Class

End Namespace
