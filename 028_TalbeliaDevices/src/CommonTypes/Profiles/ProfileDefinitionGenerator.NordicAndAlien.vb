' Builds three fixed viewing profiles, each by filling a ViewingProfileData with a name, a
' constant Guid and an ordered list of item identifier triples, then wrapping it in a new
' ViewingProfile. Each triple pairs an item type with a sensor and, for all but one entry per
' profile, the class's _deviceType; the hierarchical index entry uses the standard item, sensor
' and device types instead. The methods share no state besides _deviceType, need no call order,
' and return a new object on each call. Positions matter: entries are appended in sequence, and
' the Empty/Null triples fill positions so that later items land where the layout puts them.
Option Explicit On
Option Infer Off

Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles

    Partial Public NotInheritable Class ProfileDefinitionGenerator

        ''' <summary>
        ''' Builds a 24-entry layout whose dose items read from the IonChamber sensor, whose timing
        ''' and pulse items come from Digitizer and whose current items come from mA; Dose is at
        ''' index 0, the hierarchical index at 11 and CurrentRate at 23.
        ''' </summary>
        Public Shared Function CreateNordicIcProfile() As ViewingProfile
            ' The Guid is a constant, so every call yields a profile with the same identifier
            ' paired with the same name.
            Dim definition As New ViewingProfileData("Nordic IC", New Guid("269F8A8D-4C0C-4E4F-8D11-14FBAB0E0B44"))
            With definition.Items
                ' Entries are positional, so adding or removing one shifts every later entry; for
                ' example, Serial at index 12 would move to 11 if one of the three Empty entries
                ' below were dropped.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
                ' The three Empty/Null triples at indexes 4 to 6 hold places between
                ' TotalPulseCount and PulseRate, which therefore stays at index 7.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, _deviceType))
                ' This is the only entry not tagged with _deviceType; it uses the framework's
                ' standard item, sensor and device types and sits at index 11 in this layout.
                .Add(New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.ErrorMessage, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                ' UserComment is paired with the Null sensor, like the Empty placeholders, yet
                ' still names a real item type.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, _deviceType))
            End With
            ' Each call creates a fresh ViewingProfileData and ViewingProfile, so two returned
            ' profiles never start from the same definition object.
            Return New ViewingProfile(definition)
        End Function

        ''' <summary>
        ''' Follows the same slot pattern as the Nordic IC layout with KVAverage prepended, so each
        ''' shared item sits one index later (Dose at 1, CurrentRate at 24). Dose items read from
        ''' Multi instead of IonChamber, and five items are appended at the end, giving 30 entries.
        ''' </summary>
        Public Shared Function CreateNordicMsIcProfile() As ViewingProfile
            Dim definition As New ViewingProfileData("Nordic MS+IC", New Guid("01b0235f-78e1-4257-a517-6e6d1f91045a"))
            With definition.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, _deviceType))
                ' HVL at index 10 fills the position that the Nordic IC layout leaves as an Empty
                ' placeholder at index 9.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, _deviceType))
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
                ' Filtration at index 25 follows CurrentRate. The four IonChamber entries after
                ' it, at indexes 26 to 29, add the ion chamber's Dose, DoseRate, DosePerPulse and
                ' Serial alongside the Multi sensor's values of the same item types.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.IonChamber, _deviceType))
            End With
            Return New ViewingProfile(definition)
        End Function

        ''' <summary>
        ''' Matches the first 26 entries of Nordic MS+IC, except that it has two Empty entries after
        ''' TotalPulseCount instead of three and none between StartTime and ErrorMessage. That gives
        ''' 24 entries, ending with Filtration at index 23, and none of the trailing IonChamber
        ''' items.
        ''' </summary>
        Public Shared Function CreateAlienProfile() As ViewingProfile
            Dim definition As New ViewingProfileData("Alien Export", New Guid("06AC33FB-57B2-43E9-A3AE-C39AF85876D0"))
            With definition.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                ' With one fewer placeholder than Nordic MS+IC, PulseRate sits at index 7 instead
                ' of 8, and each entry up to StartTime is one index lower (StartTime at 13 against
                ' 14).
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, _deviceType))
                ' ErrorMessage follows StartTime directly, so from here on entries are two indexes
                ' lower than in Nordic MS+IC; for example, CurrentRate is at 22 against 24 and
                ' Filtration at 23 against 25.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.ErrorMessage, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, _deviceType))
            End With
            ' Only this profile sets the grid size here; the two Nordic methods leave ColumnCount
            ' and RowCount as ViewingProfileData has them.
            definition.ColumnCount = 3
            definition.RowCount = 3
            Return New ViewingProfile(definition)
        End Function

    End Class

End Namespace
