' Brings measurements loaded from older saved sessions up to the item layout the current code
' expects, by adding, renaming, moving and rescaling items inside each measurement's item
' collection. UpgradeSession runs UpgradeMeasurement on every measurement of a session, and
' UpgradeMeasurement applies a fixed chain of private steps that each edit the measurement in
' place. Many steps are gated on the stored application version read by GetVersion, or on whether
' a target item type already exists, so that a measurement already carrying the newer items is
' left as it is. The steps depend on one another's output, so their order in UpgradeMeasurement
' matters.
Imports System.Reflection
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace CommonTypes
    ''' <summary>
    ''' All members are Shared; the class holds no per-instance state, and the only shared state is
    ''' the lazily built version map.
    ''' </summary>
    Public NotInheritable Class ItemTypesUpgrader
        ''' <summary>
        ''' Backing field for FileVersionToInformalVersionMap; stays Nothing until the property is
        ''' first read.
        ''' </summary>
        Private Shared _versionMap As Dictionary(Of Version, String)

        ''' <summary>
        ''' Instances carry nothing, because every member is Shared.
        ''' </summary>
        Public Sub New()
            ' Intentionally left empty.
        End Sub


        ''' <summary>
        ''' Looks up the informal version string for an exact stored file version; a version missing
        ''' from the table gets no informal version from it.
        ''' </summary>
        Private Shared ReadOnly Property FileVersionToInformalVersionMap() As Dictionary(Of Version, String)
            Get
                ' Built on first access and then reused for every later lookup.
                If _versionMap Is Nothing Then
                    'each entry contains the file version (before the period) and the Accu-Gold version (after the period) following obfuscation:
                    _versionMap = New Dictionary(Of Version, String)() From {
                    {New Version("1.7.5774.23161"), "1.7.0"},
                    {New Version("1.7.5774.23164"), "1.7.0"},
                    {New Version("1.6.5620.26266"), "1.6.3"},
                    {New Version("1.6.5610.31644"), "1.6.2"},
                    {New Version("1.6.5596.24522"), "1.6.0"},
                    {New Version("1.6.5596.24519"), "1.6.0"},
                    {New Version("1.5.5528.31472"), "1.5.9"},
                    {New Version("1.5.5514.27845"), "1.5.7"},
                    {New Version("1.5.5498.19799"), "1.5.6"},
                    {New Version("1.5.5385.21766"), "1.5.3"},
                    {New Version("1.5.5297.23312"), "1.5.2"},
                    {New Version("1.5.5284.25578"), "1.5.1"}
                }
                End If
                ' Keys are compared as whole Version values, so all four components must match for
                ' a hit.
                Return _versionMap
            End Get
        End Property


        ''' <summary>
        ''' Each measurement is upgraded in place, and a new session is then built around the same
        ''' measurement collection and the old file name, title, id and update time.
        ''' </summary>
        Public Shared Function UpgradeSession(session As MeasurementSession) As MeasurementSession
            ' A Nothing session or one without a measurement collection is handed back unchanged,
            ' so callers may receive Nothing.
            If Not IsValid(session) Then
                Return session
            End If

            For Each measurement In session.Measurements.Items
                UpgradeMeasurement(measurement)
            Next

            ' The returned session wraps the collection whose measurements were just edited, not a
            ' copy of it.
            Return New MeasurementSession(session.Measurements, session.FileName, session.Title, session.Id, session.UpdatedAt)
        End Function

        ''' <summary>
        ''' Guards UpgradeSession against a missing session or a missing measurement collection.
        ''' </summary>
        Private Shared Function IsValid(session As MeasurementSession) As Boolean
            If session Is Nothing Then
                Return False
            End If
            If session.Measurements Is Nothing Then
                Return False
            End If
            Return True
        End Function


        ''' <summary>
        ''' Runs every upgrade step on one measurement and returns that same instance. Later steps
        ''' read what earlier ones wrote: the stack item must exist before the Klondike conversion,
        ''' and the trigger sensor and free-run flag must exist before the background threshold
        ''' step.
        ''' </summary>
        Public Shared Function UpgradeMeasurement(measurement As SingleMeasurement) As SingleMeasurement
            AddInformalVersionIfMissing(measurement)
            ' The stack item is added here because ConvertKlondikeDoseRateWavesIfNecessary later
            ' reads it.
            AddMeasurementStackIfMissing(measurement)
            ' This runs before AddBackgroundThresholdIfMissing, which only works with a
            ' TriggerSensor item holding a ValueOfSensorType.
            UpgradeTriggerSensorItem(measurement)
            ' The flag must exist before AddBackgroundThresholdIfMissing, which branches on
            ' IsFreeRun.
            AddFreeRunFlagIfNecessary(measurement)
            AddBackgroundThresholdIfMissing(measurement)
            ' Runs before TransformMultiDurationToKVDuration, so TotalDuration may be taken from a
            ' Multi-sensor Duration item before that item is moved to KVDuration.
            AddTotalDurationIfMissing(measurement)
            AddTotalDoseIfMissing(measurement)
            AddTotalPulseCountIfMissing(measurement)
            AddWaveVisualizationItemsIfMissing(measurement)

            ' Only the Multi-sensor Duration item is moved; Duration items of other sensors stay.
            TransformMultiDurationToKVDuration(measurement)
            CopyKvPulseRepetitionFrequencyToFrequencyForOldSessions(measurement)

            ' Runs after AddMeasurementStackIfMissing because it tests the stack value.
            ConvertKlondikeDoseRateWavesIfNecessary(measurement)

            ' Runs after the background threshold step, so a trigger sensor that was added as ion
            ' chamber is then switched to the DAP chamber as well.
            UpdateSensorAssignmentOfIonChamberDAPResults(measurement)

            UpdateDapUnits(measurement)

            UpdatedEndOfExposureDelayItemType(measurement)

            UpdateMeasurementProfileName(measurement)

            Return measurement
        End Function


        ''' <summary>
        ''' Adds an ApplicationInformalVersion item only when none exists and a non-empty string can
        ''' be derived from the stored version.
        ''' </summary>
        Private Shared Sub AddInformalVersionIfMissing(measurement As SingleMeasurement)
            Dim version = GetVersion(measurement)

            If Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.ApplicationInformalVersion) Then
                Dim informalVersion As String = ""

                If (New Version("0.0.0.0") < version) AndAlso (version < New Version("1.5.5284.25578")) Then 'this is necessary because many obfuscated older versions reported 0.0.0.0 for the device software version
                    informalVersion = version.ToString()
                ElseIf FileVersionToInformalVersionMap.ContainsKey(version) Then
                    informalVersion = FileVersionToInformalVersionMap(version)
                End If

                ' When neither rule applies, the string stays empty and no item is created.
                If Not String.IsNullOrEmpty(informalVersion) Then
                    Dim manipulator As New MeasurementManipulator(measurement)
                    manipulator.GetOrCreateItemWithValue(ItemTypes.ApplicationInformalVersion, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice, New ValueOfString(informalVersion))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Marks the measurement as "Klondike" when any Nugget item type is present, otherwise as
        ''' "Legacy", and does this only if no stack item exists yet.
        ''' </summary>
        Private Shared Sub AddMeasurementStackIfMissing(measurement As SingleMeasurement)
            If Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.MeasurementStack) Then
                Dim stack = "Legacy"
                If IsKlondikeMeasurement(measurement) Then
                    stack = "Klondike"
                End If
                Dim mm As New MeasurementManipulator(measurement)
                mm.GetOrCreateItemWithValue(ItemTypes.MeasurementStack, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice, New ValueOfString(stack))
            End If
        End Sub

        Private Shared Sub CopyKvPulseRepetitionFrequencyToFrequencyForOldSessions(measurement As SingleMeasurement)
            Dim firstFrequencyVersionOfFiles = New Version("1.3.3.1")
            Dim items = measurement.MeasurementItemCollection.Items(ItemTypes.KVFftPulseRepitionFrequency)
            Dim version = GetVersion(measurement)
            ' Exactly one source item is required; with none or several, nothing is copied.
            If items.Count = 1 AndAlso version < firstFrequencyVersionOfFiles Then
                Dim value = items.First().Result
                Dim mm As New MeasurementManipulator(measurement)
                mm.GetOrCreateItemWithValue(ItemTypes.PulseRate, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice, value)
            End If
        End Sub

        ''' <summary>
        ''' Parses the single ApplicationVersion item. With no such item, several such items, or
        ''' text that ApplicationVersionProvider cannot parse, it returns the default Version (0.0),
        ''' which compares below every real version, so all version-gated steps treat the file as
        ''' oldest.
        ''' </summary>
        Private Shared Function GetVersion(measurement As SingleMeasurement) As Version
            Dim items = measurement.MeasurementItemCollection.Items(ItemTypes.ApplicationVersion)

            Dim version As New Version()
            If items.Count = 1 AndAlso Not Digitizer.ApplicationVersionProvider.TryParse(items.First().Result.Data, version) Then
                version = New Version() 'default to smallest possible version so that everything is reparsed
            End If

            Return version
        End Function

        ''' <summary>
        ''' Derives the IsFreeRun flag from the first TriggerLevel item when no flag exists yet. The
        ''' flag is added only when that item is a string that parses to TriggerLevel.FreeRun; every
        ''' other case adds nothing, and IsFreeRun then reads False.
        ''' </summary>
        Private Shared Sub AddFreeRunFlagIfNecessary(measurement As SingleMeasurement)
            Dim triggerThresholdItems = measurement.MeasurementItemCollection.Items(ItemTypes.TriggerLevel)
            Dim freeRunFlagsItems = measurement.MeasurementItemCollection.Items(ItemTypes.IsFreeRun)

            If triggerThresholdItems.Count > 0 AndAlso freeRunFlagsItems.Count = 0 Then
                If TypeOf triggerThresholdItems.First.Result Is ValueOfString Then
                    Dim threshold As TriggerLevel = TriggerLevel.Auto
                    Dim thresholdStringValue = DirectCast(triggerThresholdItems.First.Result, ValueOfString)

                    ' Enum.TryParse accepts member names and numeric text; any text that maps to
                    ' another level leaves the measurement without a flag.
                    If Not thresholdStringValue Is Nothing AndAlso
                       [Enum].TryParse(Of TriggerLevel)(thresholdStringValue.Data, threshold) AndAlso
                       threshold = TriggerLevel.FreeRun Then
                        Dim actualResultType = New MeasurementItemIdentifierTriple(ItemTypes.IsFreeRun, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice)
                        Dim result = New MeasurementItem(New ValueOfBoolean(True), actualResultType)

                        measurement.MeasurementItemCollection.Add(result)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Copies the first PulseCount result into TotalPulseCount when TotalPulseCount is absent;
        ''' CInt converts the stored data to Integer.
        ''' </summary>
        Private Shared Sub AddTotalPulseCountIfMissing(measurement As SingleMeasurement)
            If measurement Is Nothing Then
                Return
            End If

            If Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TotalPulseCount) Then
                Dim pulseCountItem = measurement.MeasurementItemCollection.Items(ItemTypes.PulseCount).FirstOrDefault
                If Not pulseCountItem Is Nothing Then
                    Dim totalPulseCount As Integer = CInt(pulseCountItem.Result.Data)
                    Dim measurementWrapper = New Digitizer.MeasurementWrapper(measurement)

                    ' The value is written through the digitizer wrapper under the Digitizer
                    ' sensor, whatever sensor the PulseCount item had.
                    measurementWrapper.SetMeasurementResult(ItemTypes.TotalPulseCount, Sensors.Digitizer, New ValueOfInteger(totalPulseCount))
                End If
            End If
        End Sub

        ''' <summary>
        ''' For triggered measurements, a missing threshold first gets a zero item, which is then
        ''' replaced by the value read from the trigger wave when that is possible. A zero threshold
        ''' is recomputed the same way. For free-run measurements, only a missing threshold is
        ''' filled, and it is filled with zero.
        ''' </summary>
        Private Shared Sub AddBackgroundThresholdIfMissing(measurement As SingleMeasurement)
            If Not IsFreeRun(measurement) Then
                If NoBackgroundThresholdAvailable(measurement) Then
                    AddZeroBackgroundThreshold(measurement)
                    ' If the wave lookup cannot run (no usable trigger sensor, or an extracted
                    ' measurement), the zero item added above stays.
                    GetAndAddThresholdIfAvailable(measurement)
                ElseIf BackgroundThresholdIsZero(measurement) Then
                    GetAndAddThresholdIfAvailable(measurement)
                End If
            ElseIf NoBackgroundThresholdAvailable(measurement) Then
                AddZeroBackgroundThreshold(measurement)
            End If
        End Sub

        Private Shared Function IsFreeRun(measurement As SingleMeasurement) As Boolean
            Return MeasurementHasFlagSet(measurement, ItemTypes.IsFreeRun)
        End Function

        ''' <summary>
        ''' Adds a zero BackgroundThreshold in the unit of the trigger sensor's wave, but only when
        ''' a TriggerSensor item holding a ValueOfSensorType exists.
        ''' </summary>
        Private Shared Sub AddZeroBackgroundThreshold(measurement As SingleMeasurement)
            If measurement Is Nothing Then
                Return
            End If
            Dim triggerSensorItem = measurement.MeasurementItemCollection.Items(ItemTypes.TriggerSensor).FirstOrDefault
            If Not triggerSensorItem Is Nothing AndAlso TypeOf triggerSensorItem.Result Is ValueOfSensorType Then
                Dim backgroundThresholdId As MeasurementItemIdentifierTriple = GetBackgroundThresholdId(triggerSensorItem)
                Dim backgroundThresholdUnit As AtomUnit = GetBackgroundThresholdUnit(CType(triggerSensorItem.Result.Data, SensorType))
                ' The 4 fills the argument that UpdateDoubleResultUnit fills from
                ' SignificantDigits.
                Dim backgroundThresholdValue As ValueOfDouble = New ValueOfDouble(0, 4, backgroundThresholdUnit)
                measurement.MeasurementItemCollection.Add(New MeasurementItem(backgroundThresholdValue, backgroundThresholdId))
            End If
        End Sub

        ''' <summary>
        ''' Extracted (virtual) measurements are skipped. Otherwise every existing threshold item is
        ''' removed before the value from the wave is added, so exactly one remains.
        ''' </summary>
        Private Shared Sub GetAndAddThresholdIfAvailable(measurement As SingleMeasurement)
            Dim triggerSensorItem = measurement.MeasurementItemCollection.Items(ItemTypes.TriggerSensor).FirstOrDefault
            If Not triggerSensorItem Is Nothing AndAlso TypeOf triggerSensorItem.Result Is ValueOfSensorType AndAlso Not IsAnExtractedMeasurement(measurement) Then
                RemoveExistingBackgroundThresholdItem(measurement)
                Dim backgroundThresholdItem = GetBackgroundThresholdItem(measurement, triggerSensorItem)
                measurement.MeasurementItemCollection.Add(backgroundThresholdItem)
            End If
        End Sub

        ''' <summary>
        ''' The threshold is always filed under the Digitizer sensor, but keeps the device type of
        ''' the trigger sensor item.
        ''' </summary>
        Private Shared Function GetBackgroundThresholdId(triggerSensorItemType As MeasurementItem) As MeasurementItemIdentifierTriple
            Return New MeasurementItemIdentifierTriple(ItemTypes.BackgroundThreshold, Sensors.Digitizer, triggerSensorItemType.IdentifierTriple.DeviceType)
        End Function

        Private Shared Function GetBackgroundThresholdItem(measurement As SingleMeasurement, triggerSensorItemType As MeasurementItem) As MeasurementItem
            Dim triggerSensor As SensorType = TryCast(triggerSensorItemType.Result, ValueOfSensorType).Data
            Dim backgroundThresholdId As MeasurementItemIdentifierTriple = GetBackgroundThresholdId(triggerSensorItemType)
            Dim backgroundThresholdAmplitude As Double = GetBackgroundThresholdFromWave(
                GetTriggerWaveItemType(triggerSensor), triggerSensor, measurement)
            Dim backgroundThresholdUnit As AtomUnit = GetBackgroundThresholdUnit(triggerSensor)
            Dim backgroundThresholdValue As ValueOfDouble = New ValueOfDouble(backgroundThresholdAmplitude, 4, backgroundThresholdUnit)

            Return New MeasurementItem(backgroundThresholdValue, backgroundThresholdId)
        End Function

        ''' <summary>
        ''' Reads the trigger wave sample at time zero. Example: a StartTime of -0.005 with a
        ''' SampleInterval of 0.0001 gives index 50, so Wave(50) is returned. A positive StartTime
        ''' gives a negative index, which yields 0.
        ''' </summary>
        Private Shared Function GetBackgroundThresholdFromWave(triggerWaveItemType As ItemType, sensor As SensorType, measurement As SingleMeasurement) As Double
            Dim searchResult = measurement.MeasurementItemCollection.Items(triggerWaveItemType).Where(Function(i) (i.IdentifierTriple.SensorType.Equals(sensor)))

            ' Exactly one wave of that type for the trigger sensor is required; otherwise the
            ' function ends at Return Nothing.
            If searchResult.Count = 1 Then
                Dim wave = TryCast(searchResult.First().Result, ValueOfWave)
                If Not wave Is Nothing Then
                    Dim indexAtZeroTime As Double = wave.Data.StartTime * -1 / wave.Data.SampleInterval
                    Dim backgroundThresholdFromWaveData As Double = 0
                    If (indexAtZeroTime < wave.Data.Wave.Length) AndAlso (indexAtZeroTime >= 0) Then
                        backgroundThresholdFromWaveData = wave.Data.Wave(CInt(indexAtZeroTime))
                    End If
                    Return backgroundThresholdFromWaveData
                End If
            End If

            ' For a Double, Nothing is 0, so a missing wave gives a zero threshold.
            Return Nothing
        End Function

        Private Shared Function IsAnExtractedMeasurement(measurement As SingleMeasurement) As Boolean
            Dim extractedFlagItemType As ItemType = StandardItemTypes.VirtualMeasurementFlag

            Return MeasurementHasFlagSet(measurement, extractedFlagItemType)
        End Function

        ''' <summary>
        ''' Reports False when the flag item is absent and the boolean value when it is a
        ''' ValueOfBoolean. Only the first item of the type is examined.
        ''' </summary>
        Private Shared Function MeasurementHasFlagSet(measurement As SingleMeasurement, flagItemType As ItemType) As Boolean
            Dim flagItems = measurement.MeasurementItemCollection.Items(flagItemType)

            If flagItems.Count = 0 Then
                Return False
            End If

            Dim flagItem = TryCast(flagItems.First().Result, ValueOfBoolean)
            If Not flagItem Is Nothing Then
                Return flagItem.Data
            Else
                'For some reason the flag was present, but with incorrect value type. Therefore, it is safest to return that the flag IS present.
                Return True
            End If
        End Function

        ''' <summary>
        ''' True only when the first BackgroundThreshold item holds a ValueOfDouble equal to 0; a
        ''' non-double value counts as not zero.
        ''' </summary>
        Private Shared Function BackgroundThresholdIsZero(measurement As SingleMeasurement) As Boolean
            If Not measurement Is Nothing AndAlso
                measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.BackgroundThreshold) Then
                Dim threshold = TryCast(measurement.MeasurementItemCollection.Items(ItemTypes.BackgroundThreshold).First.Result, ValueOfDouble)
                If Not threshold Is Nothing Then
                    Return threshold.Data = 0
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' A Nothing measurement reports False here, so callers do not add a threshold to it.
        ''' </summary>
        Private Shared Function NoBackgroundThresholdAvailable(measurement As SingleMeasurement) As Boolean
            Return Not measurement Is Nothing AndAlso
                   Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.BackgroundThreshold)
        End Function

        Private Shared Function GetTriggerWaveItemType(sensor As SensorType) As ItemType
            Return Digitizer.TriggerSourceToSensorType.GetTriggerWaveItemType(sensor)
        End Function

        Private Shared Function GetBackgroundThresholdUnit(sensor As SensorType) As AtomUnit
            Return Digitizer.TriggerSourceToSensorType.GetTriggerWaveUnit(sensor)
        End Function


        ''' <summary>
        ''' The WaveVisualizationImprover adds the non-main-signal intervals to the measurement
        ''' passed to its constructor.
        ''' </summary>
        Private Shared Sub AddWaveVisualizationItemsIfMissing(measurement As SingleMeasurement)
            If measurement Is Nothing Then
                Return
            End If
            Dim waveImprover = New WaveVisualizationImprover(measurement)
            waveImprover.AddNonMainSignalIntervals()
        End Sub


        ''' <summary>
        ''' Just merely changes the data type of the trigger sensor item from string to SensorType, based
        ''' on the value encoding after obfuscation in Accu-Gold 1.4 and 1.5. The string value got saved equal 
        ''' to the label of the corresponding sensor type, having its screen influenced value saved before
        ''' at
        ''' <see>Talbelia.Devices.AccuGold.Definitions.Sensors</see>. This changes were necessary for enabling
        ''' the script measurement.
        ''' </summary>
        ''' <param name="measurement">The measurement containing the measurement item to be changed</param>
        Private Shared Sub UpgradeTriggerSensorItem(measurement As SingleMeasurement)
            ' Runs only while the measurement has the old TriggerSource item and not yet the new
            ' TriggerSensor item, so a second run changes nothing.
            If NewSensorItemIsNotAvailable(measurement) AndAlso OldSensorItemIsAvailable(measurement) Then
                AddNewSensorItemFromOldSensorItem(measurement)
            End If
        End Sub

        ''' <summary>
        ''' Replaces the string TriggerSource item with a TriggerSensor item that keeps the source's
        ''' sensor and device. If the item is not a string or its label matches no known sensor, the
        ''' old item is kept unchanged.
        ''' </summary>
        Private Shared Sub AddNewSensorItemFromOldSensorItem(measurement As SingleMeasurement)
            Dim sourceItem = measurement.MeasurementItemCollection.Items(ItemTypes.TriggerSource).FirstOrDefault()

            If sourceItem Is Nothing OrElse Not TypeOf sourceItem.Result Is ValueOfString Then
                Return
            End If

            Dim triggerSourceItem = TryCast(sourceItem.Result, ValueOfString)
            Dim newResultType = New MeasurementItemIdentifierTriple(ItemTypes.TriggerSensor, sourceItem.IdentifierTriple.SensorType, sourceItem.IdentifierTriple.DeviceType)
            Dim sensor = GetTriggerSensor(triggerSourceItem.Data)

            If sensor Is Nothing Then
                Return
            End If

            Dim newSensorItem As MeasurementItem = New MeasurementItem(New ValueOfSensorType(sensor), newResultType)
            ' The new item is added before the old one is removed, so the trigger information is
            ' never absent from the collection.
            measurement.MeasurementItemCollection.Add(newSensorItem)
            measurement.MeasurementItemCollection.Remove(sourceItem)
        End Sub

        Private Shared Function OldSensorItemIsAvailable(measurement As SingleMeasurement) As Boolean
            Return measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TriggerSource)
        End Function

        Private Shared Function NewSensorItemIsNotAvailable(measurement As SingleMeasurement) As Boolean
            Return Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TriggerSensor)
        End Function

        ''' <summary>
        ''' Matches the stored text against the labels of the dose diode, ion chamber and multi
        ''' sensors; any other text returns Nothing, which the caller treats as no conversion.
        ''' </summary>
        Private Shared Function GetTriggerSensor(sensorLabel As String) As SensorType
            Select Case sensorLabel
                Case Sensors.DoseDiode.LabelResource.Label
                    Return Sensors.DoseDiode
                Case Sensors.IonChamber.LabelResource.Label
                    Return Sensors.IonChamber
                Case Sensors.Multi.LabelResource.Label
                    Return Sensors.Multi
            End Select

            Return Nothing
        End Function

        ''' <summary>
        ''' Creates TotalDuration in seconds from the first Duration item, whatever its sensor. The
        ''' Duration result must be a ValueOfDouble for the DirectCast to succeed.
        ''' </summary>
        Private Shared Sub AddTotalDurationIfMissing(measurement As SingleMeasurement)
            If Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TotalDuration) Then
                Dim durationItem = measurement.MeasurementItemCollection.Items(ItemTypes.Duration).FirstOrDefault
                If Not durationItem Is Nothing Then
                    Dim measurementWrapper = New Digitizer.MeasurementWrapper(measurement)
                    measurementWrapper.SetMeasurementResult(ItemTypes.TotalDuration, Sensors.Digitizer, 4, StandardUnits.Second, DirectCast(durationItem.Result, ValueOfDouble).Data)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Creates TotalDose from the first Dose item with the same result value, sensor and
        ''' device. The Dose result must be a ValueOfDouble for the DirectCast to succeed.
        ''' </summary>
        Private Shared Sub AddTotalDoseIfMissing(measurement As SingleMeasurement)
            If Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TotalDose) Then
                Dim doseItem = measurement.MeasurementItemCollection.Items(ItemTypes.Dose).FirstOrDefault
                If Not doseItem Is Nothing Then
                    Dim doseItemValue As ValueOfDouble = DirectCast(doseItem.Result, ValueOfDouble)
                    Dim totalDoseId As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(ItemTypes.TotalDose, doseItem.IdentifierTriple.SensorType, doseItem.IdentifierTriple.DeviceType)
                    Dim totalDoseItem As MeasurementItem = New MeasurementItem(doseItemValue, totalDoseId)
                    measurement.MeasurementItemCollection.Add(totalDoseItem)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Moves the first Multi-sensor Duration item to the KVDuration type with the same result
        ''' and device, and only when no KVDuration item exists yet.
        ''' </summary>
        Private Shared Sub TransformMultiDurationToKVDuration(measurement As SingleMeasurement)
            If Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.KVDuration) Then
                Dim durationItems = measurement.MeasurementItemCollection.Items(ItemTypes.Duration)
                Dim durationItem = durationItems.
                    Where(Function(i) i.IdentifierTriple.SensorType.Equals(Sensors.Multi)).
                     FirstOrDefault
                If Not durationItem Is Nothing Then
                    Dim newDurationItemType As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(ItemTypes.KVDuration, Sensors.Multi, durationItem.IdentifierTriple.DeviceType)
                    Dim newDuration As MeasurementItem = New MeasurementItem(durationItem.Result, newDurationItemType)
                    measurement.MeasurementItemCollection.Add(newDuration)
                    measurement.MeasurementItemCollection.Remove(durationItem)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Removes BackgroundThreshold items one at a time until none are left, because Remove
        ''' takes a single item.
        ''' </summary>
        Private Shared Sub RemoveExistingBackgroundThresholdItem(measurement As SingleMeasurement)
            While measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.BackgroundThreshold)
                Dim backgroundThresholdItems = measurement.MeasurementItemCollection.Items(ItemTypes.BackgroundThreshold)
                measurement.MeasurementItemCollection.Remove(backgroundThresholdItems.First)
            End While
        End Sub

#Region "Klondike rate waves"

        ''' <summary>
        ''' Applies only to measurements whose stored version equals 2.29.5767.31637 exactly and
        ''' whose stack reads "Klondike". It rescales the dose rate waves, then reapplies the
        ''' bandwidth filter through the digitizer wrapper, then rewrites the version items, in that
        ''' order.
        ''' </summary>
        Private Shared Sub ConvertKlondikeDoseRateWavesIfNecessary(measurement As SingleMeasurement)
            Dim currentAccugoldVersion As Version = GetVersion(measurement)
            Dim unscaledKlondikeVersion As New Version("2.29.5767.31637")
            If currentAccugoldVersion = unscaledKlondikeVersion AndAlso GetMeasurementStack(measurement) = "Klondike" Then
                ShiftAllDoseRateWaves(measurement)
                ReapplyBandwidthFilterIfNecessary(measurement)
                ChangeVersionsToCurrentVersion(measurement)
            End If
        End Sub

        ''' <summary>
        ''' Any one of the three Nugget item types is enough to count as Klondike.
        ''' </summary>
        Private Shared Function IsKlondikeMeasurement(measurement As SingleMeasurement) As Boolean
            Dim result = False

            If measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.NuggetVersion) _
                            OrElse measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.NuggetRawId) _
                            OrElse measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.NuggetName) Then
                result = True
            End If
            Return result
        End Function

        Private Shared Sub ShiftAllDoseRateWaves(measurement As SingleMeasurement)
            Dim doseRateWaves = measurement.MeasurementItemCollection.Items(ItemTypes.DoseRateWave)
            For Each wave In doseRateWaves
                ShiftWave(wave)
            Next
        End Sub

        ''' <summary>
        ''' Divides every sample by 1000 in place, so for example 2500 becomes 2.5. Items whose
        ''' result is not a ValueOfWave are skipped.
        ''' </summary>
        Private Shared Sub ShiftWave(wave As MeasurementItem)
            Dim waveValue = TryCast(wave.Result, ValueOfWave)
            If waveValue IsNot Nothing Then
                For i = 0 To waveValue.Data.Wave.Length - 1
                    waveValue.Data.Wave(i) /= 1000
                Next
            End If
        End Sub

        ''' <summary>
        ''' When no integer bandwidth item exists, the filter setting is left alone.
        ''' </summary>
        Private Shared Sub ReapplyBandwidthFilterIfNecessary(measurement As SingleMeasurement)
            Dim bwResult As ValueOfInteger = GetBandwidthFilter(measurement)
            If bwResult IsNot Nothing Then
                Dim digitizerMeasurement As New Digitizer.MeasurementWrapper(measurement)
                digitizerMeasurement.SetBandwidthFilterHertz(bwResult.Data)
            End If
        End Sub

        ''' <summary>
        ''' Returns an empty string when the stack item is missing or is not a string, so the
        ''' "Klondike" comparison fails.
        ''' </summary>
        Private Shared Function GetMeasurementStack(measurement As SingleMeasurement) As String
            Dim stack As String = ""
            Dim result = measurement.MeasurementItemCollection.Items(ItemTypes.MeasurementStack).FirstOrDefault()
            If result IsNot Nothing Then
                Dim stringValue = TryCast(result.Result, ValueOfString)
                If stringValue IsNot Nothing Then
                    stack = stringValue.Data
                End If
            End If
            Return stack
        End Function

        ''' <summary>
        ''' Returns Nothing when the bandwidth item is missing or its value is not a ValueOfInteger.
        ''' </summary>
        Private Shared Function GetBandwidthFilter(measurement As SingleMeasurement) As ValueOfInteger
            Dim bwResult As ValueOfInteger = Nothing
            If measurement.MeasurementItemCollection.Contains(ItemTypes.WaveBandwidthFilterHertz) Then
                Dim result = measurement.MeasurementItemCollection.Items(ItemTypes.WaveBandwidthFilterHertz).FirstOrDefault()
                If result IsNot Nothing Then
                    bwResult = TryCast(result.Result, ValueOfInteger)
                End If
            End If
            Return bwResult
        End Function

        ''' <summary>
        ''' Writes the running application's assembly version, as a prefixed four-part string, and
        ''' its product version into the version items, through GetOrCreateItemWithValue.
        ''' </summary>
        Private Shared Sub ChangeVersionsToCurrentVersion(measurement As SingleMeasurement)
            Dim callingAssembly = Assembly.GetEntryAssembly()
            ' GetEntryAssembly can be Nothing, for example when called from unmanaged code, so the
            ' assembly holding this code is used instead.
            If callingAssembly Is Nothing Then
                callingAssembly = Assembly.GetExecutingAssembly()
            End If
            Dim projectVersion = callingAssembly.GetName().Version
            Dim formattedDeviceAssemblyVersion As String = String.Format("Accu-Gold {0}.{1}.{2}.{3}", projectVersion.Major, projectVersion.Minor, projectVersion.Build, projectVersion.Revision)
            Dim informalVersion As String = FileVersionInfo.GetVersionInfo(callingAssembly.Location).ProductVersion

            Dim mm = New MeasurementManipulator(measurement)
            mm.GetOrCreateItemWithValue(ItemTypes.ApplicationVersion, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice, New ValueOfString(formattedDeviceAssemblyVersion))
            mm.GetOrCreateItemWithValue(ItemTypes.ApplicationInformalVersion, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice, New ValueOfString(informalVersion))
        End Sub

#End Region

        ''' <summary>
        ''' For measurements flagged as DAP mode, drops the three mode flags and reassigns ion
        ''' chamber results, the trigger sensor and the out-of-range message to the DAP chamber.
        ''' </summary>
        Private Shared Sub UpdateSensorAssignmentOfIonChamberDAPResults(measurement As SingleMeasurement)
            If IsIonChamberDAPMeasurement(measurement) Then
                ' Each call removes only the first item of its type; with a single
                ' IsDAPModeEnabled item, this makes a repeated upgrade skip the whole block.
                RemoveMeasurementItemType(measurement, ItemTypes.IsDAPModeEnabled)
                RemoveMeasurementItemType(measurement, ItemTypes.IsWaveModeEnabled)
                RemoveMeasurementItemType(measurement, ItemTypes.DoseRateAndTimeMissingForWaveModeOff)

                ' Moving the items to the DAP chamber happens before the trigger sensor value is
                ' swapped; the item's identifier and its value are changed separately.
                SubstituteSensorTypeInMeasurement(measurement, Sensors.IonChamber, Sensors.DAPChamber)
                SubstituteResultInMeasurement(measurement, ItemTypes.TriggerSensor, New ValueOfSensorType(Sensors.IonChamber), New ValueOfSensorType(Sensors.DAPChamber))
                SubstituteResultInMeasurement(measurement, ItemTypes.ErrorMessage,
                                              New ValueOfString(My.Resources.DeviceStrings.MeasurementErrorIonChamberOutOfRange),
                                              New ValueOfString(My.Resources.DeviceStrings.MeasurementErrorDAPChamberOutOfRange))
            End If
        End Sub

        ''' <summary>
        ''' True only when the first IsDAPModeEnabled item holds a ValueOfBoolean set to True.
        ''' </summary>
        Private Shared Function IsIonChamberDAPMeasurement(measurement As SingleMeasurement) As Boolean

            Dim isDAPMeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.IsDAPModeEnabled).FirstOrDefault()
            If isDAPMeasurementItem Is Nothing Then
                Return False
            End If

            Dim isDAPMeasurementValue = TryCast(isDAPMeasurementItem.Result, ValueOfBoolean)
            If isDAPMeasurementValue Is Nothing Then
                Return False
            End If

            Return isDAPMeasurementValue.Data
        End Function

        Private Shared Sub RemoveMeasurementItemType(measurement As SingleMeasurement, itemType As ItemType)
            Dim item = measurement.MeasurementItemCollection.Items(itemType).FirstOrDefault()
            If Not item Is Nothing Then
                measurement.MeasurementItemCollection.Remove(item)
            End If
        End Sub

        ''' <summary>
        ''' The matching items are first copied into a list, so the collection is not changed while
        ''' its own enumeration is running. Each item is re-added under the new sensor with its
        ''' result, item type, device and health kept.
        ''' </summary>
        Private Shared Sub SubstituteSensorTypeInMeasurement(measurement As SingleMeasurement, oldSensorType As SensorType, newSensorType As SensorType)
            Dim ionChamberItems = New List(Of MeasurementItem)()
            ionChamberItems.AddRange(measurement.MeasurementItemCollection.Items(oldSensorType))
            For Each ionChamberItem In ionChamberItems
                measurement.MeasurementItemCollection.Remove(ionChamberItem)
                Dim itemTypeTriple = ionChamberItem.IdentifierTriple
                Dim newItemTypeTriple As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(itemTypeTriple.ItemType, newSensorType, itemTypeTriple.DeviceType)
                Dim newDAPChamberItem As New MeasurementItem(ionChamberItem.Result, newItemTypeTriple) With {
                    .MeasurementItemHealth = ionChamberItem.MeasurementItemHealth
                }
                measurement.MeasurementItemCollection.Add(newDAPChamberItem)
            Next
        End Sub

        ''' <summary>
        ''' Swaps the result of the first item of the given type, but only when it IsEqual to
        ''' oldResult; the identifier and health are carried over.
        ''' </summary>
        Private Shared Sub SubstituteResultInMeasurement(measurement As SingleMeasurement, itemType As ItemType, oldResult As ValueBase, newResult As ValueBase)
            Dim oldItem = measurement.MeasurementItemCollection.Items(itemType).FirstOrDefault
            If Not oldItem Is Nothing Then
                Dim itemResult As ValueBase = oldItem.Result
                If Not itemResult Is Nothing AndAlso itemResult.IsEqual(oldResult) Then
                    measurement.MeasurementItemCollection.Remove(oldItem)
                    Dim newItem = New MeasurementItem(newResult, oldItem.IdentifierTriple) With {
                        .MeasurementItemHealth = oldItem.MeasurementItemHealth
                        }
                    measurement.MeasurementItemCollection.Add(newItem)
                End If
            End If

        End Sub

        Private Shared Sub UpdateDapUnits(measurement As SingleMeasurement)
            Dim deviceSwVersion = GetVersion(measurement)
            Dim ResaveversionUsingDapUnits = New Version(2, 65)

            If deviceSwVersion < ResaveversionUsingDapUnits Then
                Dim outdatedItems = CollectItemTypesWithOutdatedDapUnits()

                Dim measItems = CollectMeasurementItemsByTypes(measurement, outdatedItems.Keys.ToList())
                Dim updatedMeasItems = UpdateAllResultUnits(outdatedItems, measItems)
                ' AddOrSetRange writes the rebuilt items back under their unchanged identifiers.
                measurement.MeasurementItemCollection.AddOrSetRange(updatedMeasItems)
            End If
        End Sub

        ''' <summary>
        ''' Picks from the standard definitions every item type whose unit is one of the three
        ''' gray-square-meter units, compared by reference, and maps it to that unit.
        ''' </summary>
        Private Shared Function CollectItemTypesWithOutdatedDapUnits() As Dictionary(Of ItemType, AtomUnit)
            Dim result As New Dictionary(Of ItemType, AtomUnit)()
            For Each currItemType In ItemTypeUnitAndValueDefinitionDictionary.Standard

                If currItemType.Value.Item2 Is UnitDefinitions.GraySquareMeter OrElse
                    currItemType.Value.Item2 Is UnitDefinitions.GraySquareMeterPerSecond OrElse
                    currItemType.Value.Item2 Is UnitDefinitions.GraySquareMeterPermAs Then

                    result.Add(currItemType.Key, currItemType.Value.Item2)
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Only results whose runtime type is exactly ValueOfDouble or ValueOfWave are rebuilt; any
        ''' other type returns Nothing and is then skipped by the caller.
        ''' </summary>
        Private Shared Function UpdateResultUnit(targetResult As ValueBase, newUnit As AtomUnit) As ValueBase
            If targetResult.GetType() Is GetType(ValueOfDouble) Then
                Return UpdateDoubleResultUnit(TryCast(targetResult, ValueOfDouble), newUnit)
            ElseIf targetResult.GetType() Is GetType(ValueOfWave) Then
                Return UpdateWaveResultUnit(TryCast(targetResult, ValueOfWave), newUnit)
            End If

            Return Nothing
        End Function
        ''' <summary>
        ''' Keeps the data and the significant digits and replaces only the unit.
        ''' </summary>
        Private Shared Function UpdateDoubleResultUnit(targetResult As ValueOfDouble, newUnit As AtomUnit) As ValueBase
            Return New ValueOfDouble(
                targetResult.Data, targetResult.SignificantDigits, newUnit)
        End Function

        Private Shared Function UpdateWaveResultUnit(targetResult As ValueOfWave, newUnit As AtomUnit) As ValueBase
            Return New ValueOfWave(
                targetResult.Data, targetResult.SignificantDigits, newUnit)
        End Function

        ''' <summary>
        ''' Gathers every item of each listed type into one flat list; types that are absent add
        ''' nothing.
        ''' </summary>
        Private Shared Function CollectMeasurementItemsByTypes(measurement As SingleMeasurement, searchedTypes As List(Of ItemType)) As List(Of MeasurementItem)
            Dim result As New List(Of MeasurementItem)()
            For Each currType In searchedTypes
                Dim candidate = measurement.MeasurementItemCollection.Items(currType)

                result.AddRange(candidate)
            Next

            Return result
        End Function

        ''' <summary>
        ''' Rebuilds each item under its own identifier with the mapped unit. Items whose type is
        ''' not in the map, or whose result cannot be rebuilt, are left out of the returned list.
        ''' </summary>
        Private Shared Function UpdateAllResultUnits(itemTypeUnitMap As Dictionary(Of ItemType, AtomUnit), outdatedItems As List(Of MeasurementItem)) As List(Of MeasurementItem)
            Dim result As New List(Of MeasurementItem)()
            For Each currItem In outdatedItems
                Dim triplet = currItem.IdentifierTriple
                Dim newUnit As AtomUnit = Nothing
                If itemTypeUnitMap.TryGetValue(triplet.ItemType, newUnit) Then
                    Dim newData = UpdateResultUnit(currItem.Result, newUnit)
                    If newData IsNot Nothing Then
                        Dim updatedItem = New MeasurementItem(newData, triplet)
                        result.Add(updatedItem)
                    End If
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' The latch pulse end (EOE) item type was renamed to "ActualEndOfExposureDelay" for clarity reasons.
        ''' </summary>
        ''' <param name="measurement">The measurement containing items to be changed</param>
        Private Shared Sub UpdatedEndOfExposureDelayItemType(measurement As SingleMeasurement)
            ' Skipped when the new type already exists, so an upgraded file is not changed twice.
            If Not measurement.MeasurementItemCollection.Contains(ItemTypes.ActualEndOfExposureDelay) Then
                SubstituteItemTypeInMeasurement(measurement, ItemTypes.EndOfExposureDelay, ItemTypes.ActualEndOfExposureDelay)
            End If
        End Sub

        ''' <summary>
        ''' Moves the first item of the old type to the new type and keeps its sensor, device,
        ''' result and health; further items of the old type stay.
        ''' </summary>
        Private Shared Sub SubstituteItemTypeInMeasurement(measurement As SingleMeasurement, oldType As ItemType, newType As ItemType)
            Dim oldItem = measurement.MeasurementItemCollection.Items(oldType).FirstOrDefault
            If Not oldItem Is Nothing Then
                Dim originalTriplet As MeasurementItemIdentifierTriple = oldItem.IdentifierTriple
                Dim updatedTriplet As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(newType, originalTriplet.SensorType, originalTriplet.DeviceType)

                measurement.MeasurementItemCollection.Remove(oldItem)
                Dim newMeasurementItem As New MeasurementItem(oldItem.Result, updatedTriplet) With {
                                      .MeasurementItemHealth = oldItem.MeasurementItemHealth
                                  }

                measurement.MeasurementItemCollection.Add(newMeasurementItem)
            End If
        End Sub

        ''' <summary>
        ''' When no profile name exists, takes the first item in collection order that is either the
        ''' deprecated manual profile file name or the profile file path, and stores only its last
        ''' path segment, for example "profiles\chest.prf" becomes "chest.prf".
        ''' </summary>
        Private Shared Sub UpdateMeasurementProfileName(measurement As SingleMeasurement)
            If Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.MeasurementProfileName) Then
                Dim profilePathItem As MeasurementItem = measurement.MeasurementItemCollection.Items.
                    Where(Function(x) x.IdentifierTriple.ItemType.Equals(ItemTypes.DeprecatedManualProfileFileName) OrElse
                    x.IdentifierTriple.ItemType.Equals(ItemTypes.MeasurementProfileFilePath)).FirstOrDefault()

                If profilePathItem IsNot Nothing Then
                    Dim nameItemTriplet = New MeasurementItemIdentifierTriple(ItemTypes.MeasurementProfileName, profilePathItem.IdentifierTriple.SensorType, profilePathItem.IdentifierTriple.DeviceType)
                    ' The source item must hold a ValueOfString for the DirectCast to succeed.
                    Dim pathResult = DirectCast(profilePathItem.Result, ValueOfString)
                    Dim nameItem = New MeasurementItem(New ValueOfString(System.IO.Path.GetFileName(pathResult.Data)), nameItemTriplet)
                    measurement.MeasurementItemCollection.Add(nameItem)
                End If
            End If
        End Sub
    End Class
End Namespace
