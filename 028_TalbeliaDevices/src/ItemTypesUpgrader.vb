' Brings measurements from older saved sessions up to the item set that newer code expects, by
' adding, deriving or relabelling items in each measurement's item collection. UpgradeSession
' walks every measurement and hands it to UpgradeMeasurement, which changes that measurement in
' place through a fixed sequence of helpers. The order matters: a trigger sensor and the free-run
' flag must exist before the background threshold step reads them, and the total duration is taken
' before the Multi duration item is relabelled. GetVersion reads the stored application version,
' which decides both the informal version and the pulse-rate copy. The file-version map is built
' lazily on first use and then shared by all calls.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Public NotInheritable Class ItemTypesUpgrader

    ''' <summary>
    ''' Private constructor, because the class is only used through its shared members.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Returns False when the session, its Measurements or the device is Nothing, so the upgrade is
    ''' skipped as a whole instead of failing partway.
    ''' </summary>
    Private Shared Function IsValid(ByVal session As MeasurementSession, ByVal device As MeasurementDevice) As Boolean
        If session Is Nothing Then
            Return False
        End If

        If session.Measurements Is Nothing Then
            Return False
        End If

        If device Is Nothing Then
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Invalid input comes back unchanged as the same instance. Otherwise each measurement is
    ''' changed in place, and a new session is built from the same Measurements object and FileName.
    ''' </summary>
    Public Shared Function UpgradeSession(ByVal session As MeasurementSession, ByVal device As MeasurementDevice) As MeasurementSession
        If Not IsValid(session, device) Then
            Return session
        End If

        For Each m As SingleMeasurement In session.Measurements.Items
            UpgradeMeasurement(m, device)
        Next

        Return New MeasurementSession(session.Measurements, session.FileName)
    End Function

    ''' <summary>
    ''' Returns the same instance it was given, after changing it. The measurement must not be
    ''' Nothing, because the first helper reads its items at once through GetVersion.
    ''' </summary>
    Public Shared Function UpgradeMeasurement(measurement As SingleMeasurement, device As MeasurementDevice) As SingleMeasurement
        AddInformalVersionIfMissing(measurement, device)

        ' Runs first because the background threshold helpers only add an item when a
        ' TriggerSensor item exists.
        AddTriggerSensorIfMissing(measurement)
        ' Must come before the threshold step, which branches on the IsFreeRun flag added here.
        AddFreeRunFlagIfNecessary(measurement)
        AddBackgroundThresholdIfMissing(measurement)
        ' Runs before TransformMultiDurationToKVDuration, which removes the Multi Duration item.
        ' Run later, it could pick a different Duration item or find none.
        AddTotalDurationIfMissing(measurement, device)
        AddTotalDoseIfMissing(measurement)
        AddTotalPulseCountIfMissing(measurement, device)
        AddWaveVisualizationItemsIfMissing(measurement, device)

        TransformMultiDurationToKVDuration(measurement)
        CopyKvPulseRepetitionFrequencyToFrequencyForOldSessions(measurement, device)
        Return measurement
    End Function

    ''' <summary>
    ''' Cache for FileVersionToInformalVersionMap. It stays Nothing until the property is first
    ''' read.
    ''' </summary>
    Private Shared _versionMap As Dictionary(Of Version, String)

    ''' <summary>
    ''' Matches exact four-part file versions to informal version strings, so a build not listed
    ''' gets no entry. Several file versions can share one informal string.
    ''' </summary>
    Private Shared ReadOnly Property FileVersionToInformalVersionMap As Dictionary(Of Version, String)
        Get
            If _versionMap Is Nothing Then
                _versionMap = New Dictionary(Of Version, String)
                _versionMap.Add(New Version("1.7.5774.23161"), "1.7.0")
                _versionMap.Add(New Version("1.7.5774.23164"), "1.7.0")
                _versionMap.Add(New Version("1.6.5620.26266"), "1.6.3")
                _versionMap.Add(New Version("1.6.5610.31644"), "1.6.2")
                _versionMap.Add(New Version("1.6.5596.24522"), "1.6.0")
                _versionMap.Add(New Version("1.6.5596.24519"), "1.6.0")
                _versionMap.Add(New Version("1.5.5528.31472"), "1.5.9")
                _versionMap.Add(New Version("1.5.5514.27845"), "1.5.7")
                _versionMap.Add(New Version("1.5.5498.19799"), "1.5.6")
                _versionMap.Add(New Version("1.5.5385.21766"), "1.5.3")
                _versionMap.Add(New Version("1.5.5297.23312"), "1.5.2")
                _versionMap.Add(New Version("1.5.5284.25578"), "1.5.1")
            End If
            Return _versionMap
        End Get
    End Property

    Private Shared Sub AddInformalVersionIfMissing(measurement As SingleMeasurement, device As MeasurementDevice)
        Dim sessionVersion As Version = GetVersion(measurement)

        If Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.ApplicationInformalVersion) Then
            Dim informalVersion As String = ""

            If New Version("0.0.0.0") < sessionVersion AndAlso sessionVersion < New Version("1.5.5284.25578") Then
                informalVersion = sessionVersion.ToString()
            ElseIf FileVersionToInformalVersionMap.ContainsKey(sessionVersion) Then
                informalVersion = FileVersionToInformalVersionMap(sessionVersion)
            End If

            ' An empty string means neither branch matched, so no item is created.
            If Not [String].IsNullOrEmpty(informalVersion) Then
                Dim itemFactory As MeasurementManipulator = New MeasurementManipulator(measurement)

                itemFactory.GetOrCreateItemWithValue(ItemTypes.ApplicationInformalVersion, Sensors.Digitizer, device, New ValueOfString(informalVersion))
            End If
        End If
    End Sub

    Private Shared Sub CopyKvPulseRepetitionFrequencyToFrequencyForOldSessions(measurement As SingleMeasurement, device As MeasurementDevice)
        Dim firstptrVersionWithFrequency As Version = New Version("1.3.3.1")
        Dim items As ReadOnlyCollection(Of MeasurementItem) = measurement.MeasurementItemCollection.Items(ItemTypes.KVFftPulseRepitionFrequency)
        Dim sessionVersion As Version = GetVersion(measurement)

        If items.Count = 1 AndAlso sessionVersion < firstptrVersionWithFrequency Then
            Dim val As ValueBase = items.First().Result
            Dim itemFactory As MeasurementManipulator = New MeasurementManipulator(measurement)

            itemFactory.GetOrCreateItemWithValue(ItemTypes.PulseRate, Sensors.Digitizer, device, val)
        End If
    End Sub

    ''' <summary>
    ''' Returns Version() unless there is exactly one ApplicationVersion item whose data parses.
    ''' With zero or several items no parse is tried.
    ''' </summary>
    Private Shared Function GetVersion(measurement As SingleMeasurement) As Version
        Dim versionItems As ReadOnlyCollection(Of MeasurementItem) = measurement.MeasurementItemCollection.Items(ItemTypes.ApplicationVersion)
        Dim parsedVersion As Version = New Version()

        ' CStr converts the stored data to text before ApplicationVersionProvider parses it.
        If versionItems.Count = 1 AndAlso Not ApplicationVersionProvider.TryParse(CStr(versionItems.First().Result.Data), parsedVersion) Then
            ' Resets the result on a failed parse, so it does not depend on what the parse left in
            ' parsedVersion.
            parsedVersion = New Version()
        End If

        Return parsedVersion
    End Function

    ''' <summary>
    ''' Adds IsFreeRun = True only when a TriggerLevel item exists, no IsFreeRun item exists, and
    ''' the first trigger level's string parses to TriggerLevel.Cumulative. Any other level, or a
    ''' value that is not a string, adds nothing, and MeasurementHasFlagSet then reads the flag as
    ''' False.
    ''' </summary>
    Private Shared Sub AddFreeRunFlagIfNecessary(measurement As SingleMeasurement)

        Dim triggerLevelItems As ReadOnlyCollection(Of MeasurementItem) = measurement.MeasurementItemCollection.Items(ItemTypes.TriggerLevel)
        Dim freeRunFlagItems As ReadOnlyCollection(Of MeasurementItem) = measurement.MeasurementItemCollection.Items(ItemTypes.IsFreeRun)

        If triggerLevelItems.Count > 0 AndAlso freeRunFlagItems.Count = 0 Then
            Dim triggerLevelValue As ValueOfString = TryCast(triggerLevelItems.First().Result, ValueOfString)
            ' The Standard default only holds a value until TryParse fills it. The Cumulative
            ' check decides the outcome.
            Dim parsedTriggerLevel As TriggerLevel = TriggerLevel.Standard

            If triggerLevelValue IsNot Nothing AndAlso [Enum].TryParse(Of TriggerLevel)(triggerLevelValue.Data, parsedTriggerLevel) AndAlso parsedTriggerLevel = TriggerLevel.Cumulative Then
                ' The identifier's device type is always AccuGoldDevice, while the device object
                ' is taken from the trigger level item.
                Dim isFreeRunIdentifierTriple As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(ItemTypes.IsFreeRun, Sensors.Digitizer, DeviceTypes.AccuGoldDevice)
                Dim isFreeRunData As ValueBase = New ValueOfBoolean(True)
                Dim isFreeRunItem As MeasurementItem = New MeasurementItem(isFreeRunData, triggerLevelItems.First().MeasurementDevice, isFreeRunIdentifierTriple)

                measurement.MeasurementItemCollection.Add(isFreeRunItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the first PulseCount item's data into a TotalPulseCount item through
    ''' MeasurementWrapper. CInt throws if that data cannot be converted to an Integer.
    ''' </summary>
    Private Shared Sub AddTotalPulseCountIfMissing(measurement As SingleMeasurement, device As MeasurementDevice)
        If measurement Is Nothing Then
            Return
        End If

        If measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TotalPulseCount) Then
            Return
        End If

        Dim pulseCountItem As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.PulseCount).FirstOrDefault()

        If pulseCountItem IsNot Nothing Then
            Dim totalPulseCount As Integer = CInt(pulseCountItem.Result.Data)

            Dim wrapper As MeasurementWrapper = New MeasurementWrapper(measurement, device)
            wrapper.SetMeasurementResult(ItemTypes.TotalPulseCount, Sensors.Digitizer, New ValueOfInteger(totalPulseCount))
        End If
    End Sub

    ''' <summary>
    ''' A free-run measurement only gets a zero threshold when it has none, and never a value
    ''' derived from the wave. Otherwise a missing threshold gets a zero item first, and then, as
    ''' with an existing zero threshold, it is replaced by a wave-derived one if a trigger sensor
    ''' exists and the measurement is not extracted. A non-zero threshold is kept.
    ''' </summary>
    Private Shared Sub AddBackgroundThresholdIfMissing(measurement As SingleMeasurement)
        If IsFreeRun(measurement) Then
            If NoBackgroundThresholdAvailable(measurement) Then
                AddZeroBackgroundThreshold(measurement)
            End If

            Return
        End If

        If NoBackgroundThresholdAvailable(measurement) Then
            AddZeroBackgroundThreshold(measurement)
            ' The zero item added just before keeps a threshold in place when this call declines
            ' to act, for example on extracted measurements.
            GetAndAddThresholdIfAvailable(measurement)
        ElseIf BackgroundThresholdIsZero(measurement) Then
            GetAndAddThresholdIfAvailable(measurement)
        End If

    End Sub

    Private Shared Function IsFreeRun(measurement As SingleMeasurement) As Boolean
        Return MeasurementHasFlagSet(measurement, ItemTypes.IsFreeRun)
    End Function


    ''' <summary>
    ''' Does nothing when there is no TriggerSensor item. The unit comes from the sensor type, and
    ''' the DirectCast requires the item's data to be a SensorType.
    ''' </summary>
    Private Shared Sub AddZeroBackgroundThreshold(measurement As SingleMeasurement)
        If measurement Is Nothing Then
            Return
        End If

        Dim triggerSensorItem As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.TriggerSensor).FirstOrDefault()

        If triggerSensorItem IsNot Nothing Then
            Dim backGroundThresholdId As MeasurementItemIdentifierTriple = GetBackgroundThresholdId(triggerSensorItem)
            Dim backgroundThresholdUnit As AtomUnit = GetBackgroundThresholdUnit(DirectCast(triggerSensorItem.Result.Data, SensorType))
            Dim zeroThreshold As ValueOfDouble = New ValueOfDouble(0.0, 4, backgroundThresholdUnit)
            Dim backgroundThresholdItem As MeasurementItem = New MeasurementItem(zeroThreshold, triggerSensorItem.MeasurementDevice, backGroundThresholdId)

            measurement.MeasurementItemCollection.Add(backgroundThresholdItem)
        End If
    End Sub

    ''' <summary>
    ''' Removes every existing BackgroundThreshold item before adding the new one, so exactly one
    ''' threshold remains afterwards.
    ''' </summary>
    Private Shared Sub GetAndAddThresholdIfAvailable(measurement As SingleMeasurement)
        Dim triggerSensor As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.TriggerSensor).FirstOrDefault()

        If triggerSensor IsNot Nothing AndAlso Not IsAnExtractedMeasurement(measurement) Then
            RemoveExistingBackgroundThresholdItem(measurement)
            Dim backgroundThresholdItem As MeasurementItem = GetBackgroundThresholdItem(measurement, triggerSensor)

            measurement.MeasurementItemCollection.Add(backgroundThresholdItem)
        End If

    End Sub

    ''' <summary>
    ''' Always uses the Digitizer sensor, with the device type copied from the trigger sensor item.
    ''' </summary>
    Private Shared Function GetBackgroundThresholdId(triggerSensorItemType As MeasurementItem) As MeasurementItemIdentifierTriple
        Return New MeasurementItemIdentifierTriple(ItemTypes.BackgroundThreshold, Sensors.Digitizer, triggerSensorItemType.IdentifierTriple.DeviceType)
    End Function

    ''' <summary>
    ''' Expects the trigger sensor item's Result to be a ValueOfSensorType. The sensor chooses which
    ''' trigger wave is read and which unit applies.
    ''' </summary>
    Private Shared Function GetBackgroundThresholdItem(measurement As SingleMeasurement, triggerSensorItemType As MeasurementItem) As MeasurementItem
        Dim sensor As SensorType = (TryCast(triggerSensorItemType.Result, ValueOfSensorType)).Data
        Dim backGroundThresholdId As MeasurementItemIdentifierTriple = GetBackgroundThresholdId(triggerSensorItemType)
        Dim backgroundThreshold As Double = GetBackgroundThresholdFromWave(GetTriggerWaveItemType(sensor), sensor, measurement)
        Dim backgroundThresholdUnit As AtomUnit = GetBackgroundThresholdUnit(sensor)
        Dim backgroundThresholdData As ValueOfDouble = New ValueOfDouble(backgroundThreshold, 4, backgroundThresholdUnit)
        Dim backgroundThresholdItem As MeasurementItem = New MeasurementItem(backgroundThresholdData, triggerSensorItemType.MeasurementDevice, backGroundThresholdId)

        Return backgroundThresholdItem
    End Function

    ''' <summary>
    ''' Needs exactly one wave item of the given type for this sensor, otherwise it returns 0. The
    ''' threshold is the sample at time zero, with index -StartTime / SampleInterval. For example,
    ''' StartTime -0.002 and SampleInterval 0.0005 give index 4, so Wave(4) is used.
    ''' </summary>
    Private Shared Function GetBackgroundThresholdFromWave(triggerWaveItemType As ItemType, sensor As SensorType, measurement As SingleMeasurement) As Double
        Dim triggerWaveItems As IEnumerable(Of MeasurementItem) = measurement.MeasurementItemCollection.Items(triggerWaveItemType).Where(Function(i) i.IdentifierTriple.SensorType.Equals(sensor))

        If triggerWaveItems.Count() = 1 Then
            Dim waveValue As ValueOfWave = TryCast(triggerWaveItems.First().Result, ValueOfWave)

            If waveValue IsNot Nothing Then
                Dim offsetVoltageRow As Double = (waveValue.Data.StartTime * -1.0) / waveValue.Data.SampleInterval
                Dim backgroundThreshold As Double = 0.0

                ' An index outside the wave keeps 0. A zero SampleInterval gives NaN or infinity,
                ' which fails these comparisons and also yields 0.
                If offsetVoltageRow < waveValue.Data.Wave.Count AndAlso offsetVoltageRow >= 0 Then
                    ' CInt rounds a fractional index to the nearest integer before the lookup.
                    backgroundThreshold = waveValue.Data.Wave(CInt(offsetVoltageRow))
                End If

                Return backgroundThreshold
            End If
        End If

        Return 0.0
    End Function

    ''' <summary>
    ''' A measurement counts as extracted when its VirtualMeasurementFlag is set under
    ''' MeasurementHasFlagSet's rules.
    ''' </summary>
    Private Shared Function IsAnExtractedMeasurement(measurement As SingleMeasurement) As Boolean
        Return MeasurementHasFlagSet(measurement, StandardItemTypes.VirtualMeasurementFlag)
    End Function

    ''' <summary>
    ''' Only the first item of the flag type is read. No item gives False, and a boolean item gives
    ''' its value.
    ''' </summary>
    Private Shared Function MeasurementHasFlagSet(measurement As SingleMeasurement, flagItemType As ItemType) As Boolean
        Dim isVirtualFlagItems As ReadOnlyCollection(Of MeasurementItem) = measurement.MeasurementItemCollection.Items(flagItemType)

        If isVirtualFlagItems.Count = 0 Then
            Return False
        End If

        Dim isVirtualFlagValue As ValueOfBoolean = TryCast(isVirtualFlagItems.First().Result, ValueOfBoolean)

        If isVirtualFlagValue IsNot Nothing Then
            Return isVirtualFlagValue.Data
        End If

        ' An item that exists but is not a ValueOfBoolean counts as set.
        Return True
    End Function

    ''' <summary>
    ''' Looks only at the first BackgroundThreshold item. A missing item, or one whose value is not
    ''' a ValueOfDouble, reads as False, so no recomputation follows.
    ''' </summary>
    Private Shared Function BackgroundThresholdIsZero(measurement As SingleMeasurement) As Boolean
        If measurement IsNot Nothing AndAlso measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.BackgroundThreshold) Then
            Dim firstBackgroundThresholdItem As ValueOfDouble = TryCast(measurement.MeasurementItemCollection.Items(ItemTypes.BackgroundThreshold).First().Result, ValueOfDouble)

            If firstBackgroundThresholdItem IsNot Nothing Then
                Return firstBackgroundThresholdItem.Data = 0.0
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Gives False for Nothing, so the add helpers are skipped for it.
    ''' </summary>
    Private Shared Function NoBackgroundThresholdAvailable(measurement As SingleMeasurement) As Boolean
        Return measurement IsNot Nothing AndAlso Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.BackgroundThreshold)
    End Function

    Private Shared Function GetTriggerWaveItemType(sensor As SensorType) As ItemType
        Return TriggerSourceToSensorType.GetTriggerWaveItemType(sensor)
    End Function

    Private Shared Function GetBackgroundThresholdUnit(sensor As SensorType) As AtomUnit
        Return TriggerSourceToSensorType.GetTriggerWaveUnit(sensor)
    End Function

    ''' <summary>
    ''' Both arguments must be present; the interval work itself is left to
    ''' WaveVisualizationImprover.
    ''' </summary>
    Private Shared Sub AddWaveVisualizationItemsIfMissing(measurement As SingleMeasurement, device As MeasurementDevice)
        If measurement IsNot Nothing AndAlso device IsNot Nothing Then
            Dim waveImprover As WaveVisualizationImprover = New WaveVisualizationImprover(measurement, device)

            waveImprover.AddNonMainSignalIntervals()
        End If
    End Sub

    ''' <summary>
    ''' First tries to convert a legacy TriggerSource item. If that did not produce a TriggerSensor,
    ''' because there was no source, it was not a string or the label was not recognised, the sensor
    ''' is inferred from the items present.
    ''' </summary>
    Private Shared Sub AddTriggerSensorIfMissing(measurement As SingleMeasurement)
        If NewSensorItemIsNotAvailable(measurement) AndAlso OldSensorItemIsAvailable(measurement) Then
            AddNewSensorItemFromOldSensorItem(measurement)
        End If

        If NewSensorItemIsNotAvailable(measurement) Then
            AddSensorItemFormAvailableSensors(measurement)
        End If
    End Sub

    ''' <summary>
    ''' Adds nothing when no real sensor owns any item, because GetTriggerSensor then returns
    ''' Nothing.
    ''' </summary>
    Private Shared Sub AddSensorItemFormAvailableSensors(measurement As SingleMeasurement)
        Dim itemsBySensor As Dictionary(Of SensorType, ICollection(Of MeasurementItem)) = GetItemsBySensor(measurement)
        Dim triggerSensor As SensorType = GetTriggerSensor(itemsBySensor)

        If triggerSensor IsNot Nothing Then
            Dim triggerSensorItem As MeasurementItem = GetTriggerSensorItem(itemsBySensor, triggerSensor)

            measurement.MeasurementItemCollection.Add(triggerSensorItem)
        End If
    End Sub

    ''' <summary>
    ''' The device and the identifier's device type both come from the first item of the first
    ''' sensor group.
    ''' </summary>
    Private Shared Function GetTriggerSensorItem(itemsBySensor As Dictionary(Of SensorType, ICollection(Of MeasurementItem)), triggerSensor As SensorType) As MeasurementItem
        Dim device As MeasurementDevice = GetDevice(itemsBySensor)
        Dim triggerSensorIdentifierTriple As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(ItemTypes.TriggerSensor, Sensors.Digitizer, device.DeviceType)
        Dim triggerSensorData As ValueBase = New ValueOfSensorType(triggerSensor)
        Dim triggerSensorItem As MeasurementItem = New MeasurementItem(triggerSensorData, device, triggerSensorIdentifierTriple)
        Return triggerSensorItem
    End Function

    ''' <summary>
    ''' Prefers Multi, then DoseDiode, then IonChamber, and otherwise the first key the dictionary
    ''' yields. An empty dictionary gives Nothing.
    ''' </summary>
    Private Shared Function GetTriggerSensor(itemsBySensor As Dictionary(Of SensorType, ICollection(Of MeasurementItem))) As SensorType
        Dim triggerSensor As SensorType = Nothing

        If itemsBySensor.ContainsKey(Sensors.Multi) Then
            triggerSensor = Sensors.Multi
        ElseIf itemsBySensor.ContainsKey(Sensors.DoseDiode) Then
            triggerSensor = Sensors.DoseDiode
        ElseIf itemsBySensor.ContainsKey(Sensors.IonChamber) Then
            triggerSensor = Sensors.IonChamber
        ElseIf itemsBySensor.Keys.Count > 0 Then
            triggerSensor = itemsBySensor.Keys.First()
        End If
        Return triggerSensor
    End Function

    ''' <summary>
    ''' Groups the measurement's items by each sensor in Sensors.RealSensors, keeping only sensors
    ''' that have at least one item.
    ''' </summary>
    Private Shared Function GetItemsBySensor(measurement As SingleMeasurement) As Dictionary(Of SensorType, ICollection(Of MeasurementItem))
        Dim itemsBySensor As Dictionary(Of SensorType, ICollection(Of MeasurementItem)) = New Dictionary(Of SensorType, ICollection(Of MeasurementItem))()

        For Each sensor As SensorType In Sensors.RealSensors
            Dim sensorItems As ReadOnlyCollection(Of MeasurementItem) = measurement.MeasurementItemCollection.Items(sensor)

            If sensorItems.Count > 0 Then
                itemsBySensor.Add(sensor, sensorItems)
            End If
        Next
        Return itemsBySensor
    End Function

    ''' <summary>
    ''' Uses the device of the first item in the first group. A new AccuGoldDevice is returned when
    ''' there are no groups.
    ''' </summary>
    Private Shared Function GetDevice(itemsBySensor As Dictionary(Of SensorType, ICollection(Of MeasurementItem))) As MeasurementDevice
        If itemsBySensor.Count > 0 Then
            Return itemsBySensor.First().Value.First().MeasurementDevice
        End If
        Return New AccuGoldDevice()
    End Function

    ''' <summary>
    ''' Replaces a legacy string TriggerSource with a typed TriggerSensor that keeps the old sensor
    ''' and device type. The old item is removed only after the new one is added, and only when its
    ''' label is recognised, so an unrecognised label stays in place.
    ''' </summary>
    Private Shared Sub AddNewSensorItemFromOldSensorItem(measurement As SingleMeasurement)
        Dim oldSensorItem As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.TriggerSource).FirstOrDefault()

        If oldSensorItem IsNot Nothing Then
            Dim oldSensorValue As ValueOfString = TryCast(oldSensorItem.Result, ValueOfString)

            If oldSensorValue IsNot Nothing Then
                Dim triggerSensorIdentifierTriple As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(ItemTypes.TriggerSensor, oldSensorItem.IdentifierTriple.SensorType, oldSensorItem.IdentifierTriple.DeviceType)
                Dim triggerSensor As SensorType = GetTriggerSensor(oldSensorValue.Data)

                If triggerSensor IsNot Nothing Then
                    Dim triggerSensorData As ValueBase = New ValueOfSensorType(triggerSensor)
                    Dim triggerSensorItem As MeasurementItem = New MeasurementItem(triggerSensorData, oldSensorItem.MeasurementDevice, triggerSensorIdentifierTriple)

                    measurement.MeasurementItemCollection.Add(triggerSensorItem)
                    measurement.MeasurementItemCollection.Remove(oldSensorItem)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks only that the type exists. Whether the value is usable is decided in
    ''' AddNewSensorItemFromOldSensorItem.
    ''' </summary>
    Private Shared Function OldSensorItemIsAvailable(measurement As SingleMeasurement) As Boolean
        Return measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TriggerSource)
    End Function

    Private Shared Function NewSensorItemIsNotAvailable(measurement As SingleMeasurement) As Boolean
        Return Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TriggerSensor)
    End Function

    ''' <summary>
    ''' Compares the stored text with each sensor's label resource text. Any other text gives
    ''' Nothing.
    ''' </summary>
    Private Shared Function GetTriggerSensor(sensorLabel As String) As SensorType
        Select Case sensorLabel
            Case Sensors.DoseDiode.LabelResource.Label
                Return Sensors.DoseDiode

            Case Sensors.IonChamber.LabelResource.Label
                Return Sensors.IonChamber

            Case Sensors.Multi.LabelResource.Label
                Return Sensors.Multi

            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Copies the first Duration item's value into TotalDuration in seconds. The CType requires
    ''' that item's Result to be a ValueOfDouble.
    ''' </summary>
    Private Shared Sub AddTotalDurationIfMissing(measurement As SingleMeasurement, device As MeasurementDevice)
        If measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TotalDuration) Then
            Return
        End If

        Dim durationItem As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.Duration).FirstOrDefault()

        If durationItem IsNot Nothing Then
            Dim wrapper As MeasurementWrapper = New MeasurementWrapper(measurement, device)

            wrapper.SetMeasurementResult(ItemTypes.TotalDuration, Sensors.Digitizer, 4, StandardUnits.Second, CType(durationItem.Result, ValueOfDouble).Data)
        End If
    End Sub

    ''' <summary>
    ''' The new TotalDose item reuses the first Dose item's value object, sensor, device type and
    ''' device. The CType requires a ValueOfDouble.
    ''' </summary>
    Private Shared Sub AddTotalDoseIfMissing(measurement As SingleMeasurement)
        If measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TotalDose) Then
            Return
        End If

        Dim doseItem As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.Dose).FirstOrDefault()

        If doseItem IsNot Nothing Then
            Dim doseValue As ValueOfDouble = CType(doseItem.Result, ValueOfDouble)
            Dim isFreeRunIdentifierTriple As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(ItemTypes.TotalDose, doseItem.IdentifierTriple.SensorType, doseItem.IdentifierTriple.DeviceType)

            measurement.MeasurementItemCollection.Add(New MeasurementItem(doseValue, doseItem.MeasurementDevice, isFreeRunIdentifierTriple))
        End If
    End Sub

    ''' <summary>
    ''' Skipped once a KVDuration exists. Otherwise the Duration item whose sensor is Multi is
    ''' relabelled as KVDuration: a new item shares its Result and device, and the old item is
    ''' removed. Durations of other sensors are left alone.
    ''' </summary>
    Private Shared Sub TransformMultiDurationToKVDuration(measurement As SingleMeasurement)
        If measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.KVDuration) Then
            Return
        End If

        Dim oldDurations As ReadOnlyCollection(Of MeasurementItem) = measurement.MeasurementItemCollection.Items(ItemTypes.Duration)
        Dim oldMultiDuration As MeasurementItem = oldDurations.Where(Function(i) i.IdentifierTriple.SensorType.Equals(Sensors.Multi)).FirstOrDefault()

        If oldMultiDuration IsNot Nothing Then
            Dim kvdurationIdentifierTriple As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(ItemTypes.KVDuration, Sensors.Multi, oldMultiDuration.IdentifierTriple.DeviceType)
            Dim kvDurationItem As MeasurementItem = New MeasurementItem(oldMultiDuration.Result, oldMultiDuration.MeasurementDevice, kvdurationIdentifierTriple)

            measurement.MeasurementItemCollection.Add(kvDurationItem)
            measurement.MeasurementItemCollection.Remove(oldMultiDuration)
        End If
    End Sub

    ''' <summary>
    ''' Removes one threshold per pass and reads the items again each time, instead of looping over
    ''' a collection while removing from it. The loop ends when the type is gone.
    ''' </summary>
    Private Shared Sub RemoveExistingBackgroundThresholdItem(measurement As SingleMeasurement)
        While measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.BackgroundThreshold)
            Dim thresholdItems As ReadOnlyCollection(Of MeasurementItem) = measurement.MeasurementItemCollection.Items(ItemTypes.BackgroundThreshold)

            measurement.MeasurementItemCollection.Remove(thresholdItems.First())
        End While
    End Sub


End Class
