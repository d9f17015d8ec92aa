' Writes signal-processing results into a SingleMeasurement as measurement items, each keyed by an
' item type, a sensor type and a device type that is fixed for the wrapper. The typed setters
' build that key and ask a MeasurementManipulator, created for the current measurement, to get or
' create an item of the right value type, then write the data into it. The dose, DAP and mA
' helpers combine several such writes and clamp or skip out-of-range numbers, and the ratio
' helpers read stored doses back to derive further items. The bandwidth-filter members keep a flag
' item and the AlteredWave of every wave item in step: setting the filter writes the flag and
' filters the waves, and removing it deletes the flag and resets each wave to an IdentityWave.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.SignalProcessing
Imports System.Collections.ObjectModel
Namespace Digitizer
''' <summary>
''' MeasurementWrapper provides the interface between Singal PRocessing and 
''' the Measurement Framework.
''' There are three main functionalities of this class:
''' 1) provide short cut for SetMeasurementItem() - a common task for signal processing.
''' 2) special functions for dose calculation which results set multiple measurement result items for a sensor
''' 3) helper methods which removes measurement results or wave and allows to check for their existence for special task
''' </summary>
Public Class MeasurementWrapper
    Implements IMeasurementWrapper
    ''' <summary>
    ''' Sample interval given to every wave written through SetWave, so callers pass only samples
    ''' and a start time and cannot choose a different spacing.
    ''' </summary>
    Private Const StandardSampleInterval As Double = 0.0001024
    ''' <summary>
    ''' Set once in the constructor; every identifier triple this class builds uses it, so items
    ''' written here are only found again by lookups made with the same device type.
    ''' </summary>
    Private ReadOnly _deviceType As DeviceType
    Private _measurement As SingleMeasurement
    ''' <summary>
    ''' Always tied to _measurement; the Measurement setter replaces both together, so writes never
    ''' go to a measurement other than the current one.
    ''' </summary>
    Private _manipulator As MeasurementManipulator
    ''' <summary>
    ''' Shared key for the bandwidth flag; it matches the triple SetBandwidthFilterHertzFlag builds
    ''' (WaveBandwidthFilterHertz, Digitizer, _deviceType), which is why IsBandwidthFilterEnabled
    ''' finds the flag that SetBandwidthFilterHertz writes.
    ''' </summary>
    Private Shared ReadOnly BandwidthFilterTriple As New MeasurementItemIdentifierTriple(ItemTypes.WaveBandwidthFilterHertz, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice)

    Public Property Measurement As SingleMeasurement Implements IMeasurementWrapper.Measurement
        Get
            Return _measurement
        End Get
        Set(ByVal value As SingleMeasurement)
            _measurement = value
            ' Rebuilt on each assignment so that later setters create and update items in the
            ' newly assigned measurement.
            _manipulator = New MeasurementManipulator(_measurement)
        End Set
    End Property

    Public Sub New(ByVal measurement As SingleMeasurement)
        ' Goes through the property rather than the field so the manipulator is created too.
        Me.Measurement = measurement
        _deviceType = DeviceTypes.AccuGoldUsbDevice
    End Sub

    Public Sub RemoveIfPresent(ByVal itemType As ItemType) Implements IMeasurementWrapper.RemoveIfPresent
        If itemType Is Nothing Then Return
        ' Only the first item of this type is removed; when several sensors carry the same item
        ' type, the others stay in the collection.
        Dim items As ReadOnlyCollection(Of MeasurementItem) = _measurement.MeasurementItemCollection.Items(itemType)
        If items.Count > 0 Then
            _measurement.MeasurementItemCollection.Remove(items(0))
        End If
    End Sub

    Public Sub RemoveIfPresent(ByVal itemTriple As MeasurementItemIdentifierTriple) Implements IMeasurementWrapper.RemoveIfPresent
        If itemTriple Is Nothing Then Return
        ' Contains is checked before Item, so a missing triple is a silent no-op instead of a
        ' lookup on an absent key.
        If _measurement.MeasurementItemCollection.Contains(itemTriple) Then
            Dim item As MeasurementItem = _measurement.MeasurementItemCollection.Item(itemTriple)
            _measurement.MeasurementItemCollection.Remove(item)
        End If
    End Sub

    Public Sub FlushMeasurementItems() Implements IMeasurementWrapper.FlushMeasurementItems
        ' Clears every item except the measurement identifier, run through the dispatcher helper
        ' like the whitelist overload.
        DispatcherHelper.DispatchInvokeIfNecessary(Sub() _measurement.MeasurementItemCollection.ClearAllExceptId())
    End Sub

    ''' <summary>
    ''' Keeps every item whose type appears in whiteListedItemTypes and drops the rest except the
    ''' identifier; types that are not present are skipped.
    ''' </summary>
    Public Sub FlushMeasurementItems(ByVal whiteListedItemTypes As IEnumerable(Of ItemType)) Implements IMeasurementWrapper.FlushMeasurementItems
        DispatcherHelper.DispatchInvokeIfNecessary(
            Sub()
                ' The items to keep are collected before clearing because ClearAllExceptId would
                ' otherwise remove them; they are then added back, so the whole sequence runs
                ' inside one dispatched delegate.
                Dim whitelistedItems As New List(Of MeasurementItem)()
                For Each type In whiteListedItemTypes
                    If _measurement.MeasurementItemCollection.ItemTypes.Contains(type) Then
                        whitelistedItems.AddRange(_measurement.MeasurementItemCollection.Items(type))
                    End If
                Next
                _measurement.MeasurementItemCollection.ClearAllExceptId()
                _measurement.MeasurementItemCollection.AddOrSetRange(whitelistedItems)
            End Sub)
    End Sub

    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal precision As Integer,
                                    ByVal unit As AtomUnit, ByVal value As Double) Implements IMeasurementWrapper.SetMeasurementResult
        SetNumericResult(_manipulator, itemType, sensorType, precision, unit, value)
    End Sub

    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType,
                                    ByVal unit As AtomUnit, ByVal value As Double) Implements IMeasurementWrapper.SetMeasurementResult
        ' Same as the overload above with four significant digits, the precision most results in
        ' this class use.
        SetNumericResult(_manipulator, itemType, sensorType, 4, unit, value)
    End Sub

    ''' <summary>
    ''' The manipulator is passed in, but the device type in the key always comes from this wrapper.
    ''' </summary>
    Public Sub SetNumericResult(ByVal manipulator As MeasurementManipulator, ByVal itemType As ItemType, ByVal sensorType As SensorType,
                                ByVal precision As Integer, ByVal unit As AtomUnit, ByVal value As Double) Implements IMeasurementWrapper.SetNumericResult
        ' Negative values are dropped without writing, so an earlier value for the same triple
        ' stays unchanged; zero passes and is stored. Callers that must always write a value clamp
        ' to zero first, as SetValidDoseRateResult and SetDAPSensorResults do.
        If value < 0 Then Return
        Dim itemTriple = New MeasurementItemIdentifierTriple(itemType, sensorType, _deviceType)
        ' Get-or-create means a repeated call for the same triple overwrites the existing value
        ' instead of adding a second item.
        Dim resultValue = manipulator.GetOrCreateItemWithValueType(itemTriple, GetType(ValueOfDouble), precision, unit).Result
        resultValue.SetData(value)
    End Sub

    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As Boolean) Implements IMeasurementWrapper.SetMeasurementResult
        SetBooleanResult(itemType, sensorType, value)
    End Sub

    Public Sub SetBooleanResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As Boolean) Implements IMeasurementWrapper.SetBooleanResult
        Dim itemTriple = New MeasurementItemIdentifierTriple(itemType, sensorType, _deviceType)
        Dim item As ValueOfBoolean = DirectCast(_manipulator.GetOrCreateItemWithValueType(itemTriple, GetType(ValueOfBoolean)).Result, ValueOfBoolean)
        item.SetData(value)
    End Sub

    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As ValueBase) Implements IMeasurementWrapper.SetMeasurementResult
        ' Hands the prebuilt value to the manipulator together with the three key parts, instead
        ' of creating an empty value of a given type and filling it.
        _manipulator.GetOrCreateItemWithValue(itemType, sensorType, _deviceType, value)
    End Sub

    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As DateTime) Implements IMeasurementWrapper.SetMeasurementResult
        Dim itemTriple = New MeasurementItemIdentifierTriple(itemType, sensorType, _deviceType)
        Dim itemResult As ValueOfDateTime = DirectCast(_manipulator.GetOrCreateItemWithValueType(itemTriple, GetType(ValueOfDateTime)).Result, ValueOfDateTime)
        itemResult.SetData(value)
    End Sub

    Public Sub SetTimeInterval(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As TimeIntervalData,
                               ByVal significantDigits As Integer, ByVal unitOfCorrespondingWave As AtomUnit) Implements IMeasurementWrapper.SetTimeInterval
        Dim itemTriple = New MeasurementItemIdentifierTriple(itemType, sensorType, _deviceType)
        ' The precision and unit given here are used only when the item is created, just as the
        ' numeric setters do.
        Dim itemResult As ValueOfTimeInterval = DirectCast(_manipulator.GetOrCreateItemWithValueType(itemTriple, GetType(ValueOfTimeInterval), significantDigits, unitOfCorrespondingWave).Result, ValueOfTimeInterval)
        itemResult.SetData(value)
    End Sub

    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As String) Implements IMeasurementWrapper.SetMeasurementResult
        Dim itemTriple = New MeasurementItemIdentifierTriple(itemType, sensorType, _deviceType)
        Dim itemResult As ValueOfString = DirectCast(_manipulator.GetOrCreateItemWithValueType(itemTriple, GetType(ValueOfString)).Result, ValueOfString)
        itemResult.SetData(value)
    End Sub

    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As Integer) Implements IMeasurementWrapper.SetMeasurementResult
        Dim itemTriple = New MeasurementItemIdentifierTriple(itemType, sensorType, _deviceType)
        Dim itemResult As ValueOfInteger = DirectCast(_manipulator.GetOrCreateItemWithValueType(itemTriple, GetType(ValueOfInteger)).Result, ValueOfInteger)
        itemResult.SetData(value)
    End Sub

    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As SensorType) Implements IMeasurementWrapper.SetMeasurementResult
        Dim itemTriple = New MeasurementItemIdentifierTriple(itemType, sensorType, _deviceType)
        Dim item As ValueOfSensorType = DirectCast(_manipulator.GetOrCreateItemWithValueType(itemTriple, GetType(ValueOfSensorType)).Result, ValueOfSensorType)
        item.SetData(value)
    End Sub

    Public Sub SetMeasurementWave(ByVal itemType As ItemType, ByVal sensorType As SensorType,
                                  ByVal unit As AtomUnit, ByVal wave As Single(), ByVal startTime As Double) Implements IMeasurementWrapper.SetMeasurementWave
        SetWave(itemType, sensorType, unit, wave, startTime)
    End Sub

    ''' <summary>
    ''' Packs the samples, the start time and the fixed StandardSampleInterval into a WaveData
    ''' stored at precision 4 in the given unit.
    ''' </summary>
    Private Sub SetWave(ByVal itemType As ItemType, ByVal sensorType As SensorType,
                               ByVal unit As AtomUnit, ByVal wave As Single(), ByVal startTime As Double)
        Dim itemTriple = New MeasurementItemIdentifierTriple(itemType, sensorType, _deviceType)
        Dim item As ValueOfWave = DirectCast(_manipulator.GetOrCreateItemWithValueType(itemTriple, GetType(ValueOfWave), 4, unit).Result, ValueOfWave)
        Dim waveData = New WaveData(wave, startTime, StandardSampleInterval)
        item.SetData(waveData)
    End Sub

    Public Sub SetMeasurementKVWave(ByVal wave As Single(), ByVal startTime As Double) Implements IMeasurementWrapper.SetMeasurementKVWave
        ' The kV wave is always stored under the Multi sensor in volts, so its unit decides which
        ' filter GetFilterAction picks for it.
        SetWave(ItemTypes.KVWave, Sensors.Multi, UnitDefinitions.Volt, wave, startTime)
    End Sub

    ''' <summary>
    ''' Writes the full result set for one dose sensor: Dose and TotalDose get the same integral,
    ''' the rate goes through SetValidDoseRateResult, and the wave and dose per pulse are optional.
    ''' </summary>
    Public Sub SetDoseSensorResults(ByVal sensorType As SensorType, ByVal integral As Double, ByVal rate As Double,
                                    ByVal doseRateWave As Single(), ByVal pulsed As Double, ByVal waveStartTime As Double) Implements IMeasurementWrapper.SetDoseSensorResults
        ' A zero, negative or NaN integral lands in the Else branch and is stored as 0, so both
        ' dose items always exist after this call.
        If integral > 0 Then
            SetMeasurementResult(ItemTypes.Dose, sensorType, StandardUnits.Gray, integral)
            SetMeasurementResult(ItemTypes.TotalDose, sensorType, StandardUnits.Gray, integral)
        Else
            SetMeasurementResult(ItemTypes.Dose, sensorType, StandardUnits.Gray, 0)
            SetMeasurementResult(ItemTypes.TotalDose, sensorType, StandardUnits.Gray, 0)
        End If
        SetValidDoseRateResult(sensorType, ItemTypes.DoseRate, rate)
        If doseRateWave IsNot Nothing Then
            SetMeasurementWave(ItemTypes.DoseRateWave, sensorType, StandardUnits.GrayPerSecond, doseRateWave, waveStartTime)
        End If
        ' Unlike Dose, DosePerPulse is written only when positive, so a previous value is kept
        ' when pulsed is zero or negative.
        If pulsed > 0 Then
            SetMeasurementResult(ItemTypes.DosePerPulse, sensorType, StandardUnits.Gray, pulsed)
        End If
    End Sub

    Public Sub SetDoseRateEndResult(ByVal sensorType As SensorType, ByVal rate As Double) Implements IMeasurementWrapper.SetDoseRateEndResult
        SetDoseRateEndResult(sensorType, ItemTypes.DoseRateEnd, rate)
    End Sub

    ''' <summary>
    ''' Overload that lets the caller choose the item type while keeping the rule that a rate below
    ''' or equal to zero is stored as 0.
    ''' </summary>
    Public Sub SetDoseRateEndResult(sensorType As SensorType, itemType As ItemType, rate As Double) Implements IMeasurementWrapper.SetDoseRateEndResult
        SetValidDoseRateResult(sensorType, itemType, rate)
    End Sub

    Public Sub SetDoseRateHoldResult(ByVal sensorType As SensorType, ByVal rate As Double) Implements IMeasurementWrapper.SetDoseRateHoldResult
        ' Routes the DoseRateHold item type through the same rate path as the end result.
        SetDoseRateEndResult(sensorType, ItemTypes.DoseRateHold, rate)
    End Sub

    Public Sub SetDoseRateHoldResult(sensorType As SensorType, itemType As ItemType, rate As Double) Implements IMeasurementWrapper.SetDoseRateHoldResult
        SetValidDoseRateResult(sensorType, itemType, rate)
    End Sub

    ''' <summary>
    ''' Writes the rate in gray per second and always writes something: values that are zero,
    ''' negative or NaN become 0. For example rate -0.3 is stored as 0, while SetNumericResult alone
    ''' would skip it.
    ''' </summary>
    Private Sub SetValidDoseRateResult(sensorType As SensorType, itemType As ItemType, value As Double)
        If value > 0 Then
            SetMeasurementResult(itemType, sensorType, StandardUnits.GrayPerSecond, value)
        Else
            SetMeasurementResult(itemType, sensorType, StandardUnits.GrayPerSecond, 0)
        End If
    End Sub

    Public Sub SetDAPSensorResults(ByVal sensorType As SensorType, ByVal dap As Double, ByVal rate As Double,
                                   ByVal dapPerPulse As Double, ByVal dapRateWave As Single(), ByVal waveStartTime As Double) Implements IMeasurementWrapper.SetDAPSensorResults
        ' Each negative DAP value is clamped to 0 before the write, so all three DAP items are
        ' always written, while a missing wave array only skips the wave item.
        If dap < 0 Then dap = 0
        SetMeasurementResult(ItemTypes.DoseAreaProduct, sensorType, UnitDefinitions.GraySquareMeter, dap)
        If rate < 0 Then rate = 0
        SetMeasurementResult(ItemTypes.DoseAreaProductRate, sensorType, UnitDefinitions.GraySquareMeterPerSecond, rate)
        If dapPerPulse < 0 Then dapPerPulse = 0
        SetMeasurementResult(ItemTypes.DoseAreaProductPerPulse, sensorType, UnitDefinitions.GraySquareMeter, dapPerPulse)
        If dapRateWave IsNot Nothing Then
            SetMeasurementWave(ItemTypes.DoseAreaProductRateWave, sensorType, UnitDefinitions.GraySquareMeterPerSecond, dapRateWave, waveStartTime)
        End If
    End Sub

    ''' <summary>
    ''' No clamping is done here, so a negative integral or rate is skipped by SetNumericResult and
    ''' any earlier value for Current or CurrentRate remains.
    ''' </summary>
    Public Sub SetmASensorResults(ByVal integral As Double, ByVal rate As Double, ByVal wave As Single(), ByVal waveStartTime As Double) Implements IMeasurementWrapper.SetmASensorResults
        SetMeasurementResult(ItemTypes.Current, Sensors.mA, UnitDefinitions.AmpereSecond, integral)
        SetMeasurementResult(ItemTypes.CurrentRate, Sensors.mA, StandardUnits.Ampere, rate)
        If wave IsNot Nothing Then
            SetMeasurementWave(ItemTypes.CurrentWave, Sensors.mA, StandardUnits.Ampere, wave, waveStartTime)
        End If
    End Sub

    Public Function GetSensorDose(ByVal sensorType As SensorType) As Double Implements IMeasurementWrapper.GetSensorDose
        Return GetSensorNumericValue(ItemTypes.Dose, sensorType)
    End Function

    Public Function GetClampIntegral() As Double Implements IMeasurementWrapper.GetClampIntegral
        ' Reads the mA clamp charge stored by SetmASensorResults, in ampere-seconds, or 0 when it
        ' is absent.
        Return GetSensorNumericValue(ItemTypes.Current, Sensors.mA)
    End Function

    ''' <summary>
    ''' Returns 0 when no item exists for the triple, which callers cannot tell apart from a stored
    ''' 0; the ratio helpers treat both cases as having nothing to divide. The stored result must be
    ''' a ValueOfDouble, or DirectCast throws InvalidCastException.
    ''' </summary>
    Public Function GetSensorNumericValue(ByVal itemType As ItemType, ByVal sensorType As SensorType) As Double Implements IMeasurementWrapper.GetSensorNumericValue
        Dim itemTriple As New MeasurementItemIdentifierTriple(itemType, sensorType, _deviceType)
        If _measurement.MeasurementItemCollection.Contains(itemTriple) Then
            Return (DirectCast(_measurement.MeasurementItemCollection.Item(itemTriple).Result, ValueOfDouble)).Data
        End If
        Return 0
    End Function

    Public Sub AddMeasurementItem(ByVal item As MeasurementItem) Implements IMeasurementWrapper.AddMeasurementItem
        ' Passes the item and its result's runtime type to the manipulator; unlike
        ' AddClonedMeasurementItem, it copies no Data explicitly.
        _manipulator.GetOrCreateItemWithValueType(item, item.Result.GetType)
    End Sub

    ''' <summary>
    ''' Gets or creates an item with the same triple, value type, unit and precision as the given
    ''' item, then copies its Data across, overwriting any value already stored under that triple.
    ''' </summary>
    Public Sub AddClonedMeasurementItem(ByVal item As MeasurementItem) Implements IMeasurementWrapper.AddClonedMeasurementItem
        Dim requestedItem = GetClonedItem(item)
        requestedItem.Result.SetData(item.Result.Data)
    End Sub

    Private Function GetClonedItem(item As MeasurementItem) As MeasurementItem
        Dim itemTriple = item.IdentifierTriple
        ' Only values that carry a unit need the unit-aware create call; others are created from
        ' the triple and type alone.
        Dim unitValue = TryCast(item.Result, IHaveAUnit)
        If unitValue IsNot Nothing Then
            Return GetClonedItemWithUnit(item, unitValue, itemTriple)
        Else
            Return _manipulator.GetOrCreateItemWithValueType(itemTriple, item.Result.GetType)
        End If
    End Function

    Private Function GetClonedItemWithUnit(item As MeasurementItem, unitValue As IHaveAUnit, id As MeasurementItemIdentifierTriple) As MeasurementItem
        Dim doubleValue = TryCast(item.Result, ValueOfDouble)
        If doubleValue IsNot Nothing Then
            ' Double values keep their significant digits; any other unit-bearing value type is
            ' created with a precision of 3.
            Return _manipulator.GetOrCreateItemWithValueType(id, item.Result.GetType, doubleValue.SignificantDigits, unitValue.Unit)
        Else
            Return _manipulator.GetOrCreateItemWithValueType(id, item.Result.GetType, 3, unitValue.Unit)
        End If
    End Function

    ''' <summary>
    ''' Builds the triple with this wrapper's device type, so only items written under that device
    ''' type are removed.
    ''' </summary>
    Public Sub RemoveIfPresent(ByVal itemType As ItemType, ByVal sensorType As SensorType) Implements IMeasurementWrapper.RemoveIfPresent
        Dim itemTriple As New MeasurementItemIdentifierTriple(itemType, sensorType, _deviceType)
        RemoveIfPresent(itemTriple)
    End Sub

    Public Sub SetMeasurementState(ByVal measurementState As MeasurementState) Implements IMeasurementWrapper.SetMeasurementState
        _manipulator.SetState(measurementState)
    End Sub

    Public Sub SetMeasurementHealth(ByVal measurementHealth As MeasurementHealth) Implements IMeasurementWrapper.SetMeasurementHealth
        _manipulator.SetHealth(measurementHealth)
    End Sub

    Public Sub SetWaveSuppression(ByVal sensorType As SensorType, ByVal suppressWave As Boolean, ByVal waveMessageId As String) Implements IMeasurementWrapper.SetWaveSuppression
        ' The suppression flag and the message id are written under the same sensor, so readers
        ' find both with one sensor type.
        SetBooleanResult(ItemTypes.SuppressWave, sensorType, suppressWave)
        SetMeasurementResult(ItemTypes.WaveWarningMessage, sensorType, waveMessageId)
    End Sub

    Public Sub SetUserComment(ByVal comment As String)
        ' User comments belong to the whole measurement and are keyed with Sensors.Null rather
        ' than a real sensor.
        SetMeasurementResult(ItemTypes.UserComment, Sensors.Null, comment)
    End Sub

    ''' <summary>
    ''' Stores the calibration details as strings and a date under the Multi sensor, except
    ''' Modality, which goes under Sensors.Null like other measurement-wide items.
    ''' </summary>
    Public Sub AddMultisensorBaseCalibrationInfo(ByVal tuple As MultisensorCalibrationAndCorrection) Implements IMeasurementWrapper.AddMultisensorBaseCalibrationInfo
        SetMeasurementResult(ItemTypes.CalibrationTitle, Sensors.Multi, tuple.LabelWithGroup)
        SetMeasurementResult(ItemTypes.CalibrationName, Sensors.Multi, tuple.Name)
        SetMeasurementResult(ItemTypes.CalibrationGuid, Sensors.Multi, tuple.Calibration.Guid.ToString)
        SetMeasurementResult(ItemTypes.CalibrationDate, Sensors.Multi, tuple.Calibration.IssueDate)
        SetMeasurementResult(ItemTypes.TubeAnode, Sensors.Multi, tuple.Anode.ToString)
        SetMeasurementResult(ItemTypes.TubeFilter, Sensors.Multi, tuple.Filter.ToString)
        SetMeasurementResult(ItemTypes.Modality, Sensors.Null, tuple.Modality.ToString)
    End Sub

    Public Sub AddMultisensorBaseCorrectionInfo(ByVal tuple As MultisensorCalibrationAndCorrection) Implements IMeasurementWrapper.AddMultisensorBaseCorrectionInfo
        ' An identity correction writes nothing, so earlier correction items are left as they
        ' were.
        If Not tuple.Correction.IsIdentity Then
            ' A null correction name is stored as an empty string, so the string item is still
            ' created.
            SetMeasurementResult(ItemTypes.CorrectionName, Sensors.Multi, If(tuple.Correction.Name, ""))
            SetMeasurementResult(ItemTypes.CorrectionGuid, Sensors.Multi, tuple.Correction.Guid.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when the measurement has no wave items, so the flag is never written for a
    ''' measurement without waves and IsBandwidthFilterEnabled then stays False.
    ''' </summary>
    Public Sub SetBandwidthFilterHertz(ByVal bandwidthHertz As Integer) Implements IMeasurementWrapper.SetBandwidthFilterHertz
        Dim waveNodes As List(Of ValueOfWave) = GetAllWaveNodes()
        If waveNodes.Count > 0 Then
            ' The flag is written before filtering, so the flag and the filtered waves exist
            ' together once this call returns.
            SetBandwidthFilterHertzFlag(bandwidthHertz)
            FilterWavesForBandwidth(waveNodes, bandwidthHertz)
        End If
    End Sub

    Private Sub SetBandwidthFilterHertzFlag(bandwidthHertz As Integer)
        SetMeasurementResult(ItemTypes.WaveBandwidthFilterHertz, Sensors.Digitizer, bandwidthHertz)
    End Sub

    Private Shared Sub FilterWavesForBandwidth(waveNodes As List(Of ValueOfWave), bandwidthHertz As Integer)
        For Each node As ValueOfWave In waveNodes
            FilterWaveForBandwidth(node, bandwidthHertz)
        Next
    End Sub

    Private Shared Sub FilterWaveForBandwidth(node As ValueOfWave, bandwidthHertz As Integer)
        ' A wave with no alteration is first wrapped in a BandwidthFilteredWave built from its raw
        ' Data, so the TryCast below succeeds; one that is already band-filtered is filtered again
        ' with the new bandwidth, and any other AlteredWave type is left as it is.
        If TypeOf node.AlteredWave Is IdentityWave Then
            node.AlteredWave = New BandwidthFilteredWave(node.Data)
        End If
        Dim bandwithFilteredWave = TryCast(node.AlteredWave, BandwidthFilteredWave)
        If bandwithFilteredWave IsNot Nothing Then
            Dim filterAction = GetFilterAction(node, bandwidthHertz)
            bandwithFilteredWave.FilterWave(filterAction)
        End If
    End Sub

    Private Shared Function GetFilterAction(node As ValueOfWave, bandwidthHertz As Integer) As Action(Of BandwidthFilteredWave)
        ' Waves whose unit equals StandardUnits.Volt use the KV filter; every other unit uses the
        ' common filter.
        If node.Unit = StandardUnits.Volt Then
            Return GetFilterActionForVolt(bandwidthHertz)
        End If
        Return GetFilterActionForCommon(bandwidthHertz)
    End Function

    Private Shared Function GetFilterActionForCommon(bandwidthHertz As Integer) As Action(Of BandwidthFilteredWave)
        ' Returned as a delegate so FilterWave runs it on its own instance; it filters a copy of
        ' OriginalWaveData rather than the current values, so filtering again with a new bandwidth
        ' starts from the raw samples instead of filtering twice.
        Return Sub(filteredWave As BandwidthFilteredWave)
                   Dim originalWaveData = New WaveSamples() With {.Wave = filteredWave.OriginalWaveData.Wave, .SampleInterval = filteredWave.OriginalWaveData.SampleInterval}
                   Dim bandwidthFilter = New WaveBandwidthFilter(originalWaveData, bandwidthHertz)
                   Dim newWaveData As WaveSamples = bandwidthFilter.Filter
                   ' The filter may return a different sample interval, so both the samples and
                   ' the interval are replaced, along with the bandwidth used.
                   filteredWave.SetValues(newWaveData.Wave, newWaveData.SampleInterval, bandwidthHertz)
               End Sub
    End Function

    Private Shared Function GetFilterActionForVolt(bandwidthHertz As Integer) As Action(Of BandwidthFilteredWave)
        ' Same steps as the common action, but with KVWaveBandwidthFilter for voltage waves.
        Return Sub(filteredWave As BandwidthFilteredWave)
                   Dim originalWaveData = New WaveSamples() With {.Wave = filteredWave.OriginalWaveData.Wave, .SampleInterval = filteredWave.OriginalWaveData.SampleInterval}
                   Dim waveBandwidthFilter = New KVWaveBandwidthFilter(originalWaveData, bandwidthHertz)
                   Dim newWaveData As WaveSamples = waveBandwidthFilter.Filter
                   filteredWave.SetValues(newWaveData.Wave, newWaveData.SampleInterval, bandwidthHertz)
               End Sub
    End Function

    Private Function GetAllWaveNodes() As List(Of ValueOfWave)
        ' Collects every item in the Wave category and keeps those whose result is a ValueOfWave;
        ' the returned list is new, so callers can loop over it while node properties change.
        Dim waveItems As ReadOnlyCollection(Of MeasurementItem) = _measurement.MeasurementItemCollection.Items(StandardItemTypeCategories.Wave)
        Dim waveNodes As New List(Of ValueOfWave)
        For Each item As MeasurementItem In waveItems
            Dim waveNode As ValueOfWave = TryCast(item.Result, ValueOfWave)
            If waveNode IsNot Nothing Then
                waveNodes.Add(waveNode)
            End If
        Next
        Return waveNodes
    End Function

    Public Function IsBandwidthFilterEnabled() As Boolean Implements IMeasurementWrapper.IsBandwidthFilterEnabled
        ' Tests only for the flag item that SetBandwidthFilterHertz writes; the state of the waves
        ' is not checked.
        Return _measurement.MeasurementItemCollection.Contains(BandwidthFilterTriple)
    End Function

    Public Function IsExtractedMeasurement() As Boolean Implements IMeasurementWrapper.IsExtractedMeasurement
        Return _measurement.MeasurementItemCollection.Contains(StandardItemTypes.VirtualMeasurementFlag)
    End Function

    Public Function IsComboModeMeasurement() As Boolean Implements IMeasurementWrapper.IsComboModeMeasurement
        ' Returns the stored Boolean of the first IsComboModeEnabled item, or False when none
        ' exists.
        Dim item As MeasurementItem = _measurement.MeasurementItemCollection.Items(ItemTypes.IsComboModeEnabled).FirstOrDefault
        If item IsNot Nothing Then
            Return (DirectCast(item.Result, ValueOfBoolean)).Data
        End If
        Return False
    End Function

    Public Function GetBandwidthFilterHertz() As Integer Implements IMeasurementWrapper.GetBandwidthFilterHertz
        ' Reads the flag without checking Contains, so callers should first confirm
        ' IsBandwidthFilterEnabled.
        Dim item As MeasurementItem = _measurement.MeasurementItemCollection.Item(BandwidthFilterTriple)
        Return (DirectCast(item.Result, ValueOfInteger)).Data
    End Function

    Public Sub RemoveBandwidthFilter() Implements IMeasurementWrapper.RemoveBandwidthFilter
        ' The flag is used as the marker, so waves are reset only when the flag exists.
        If IsBandwidthFilterEnabled() Then
            RemoveBandwidthFilterFlagAndWaves()
        End If
    End Sub

    Private Sub RemoveBandwidthFilterFlagAndWaves()
        RemoveBandwidthFilterFlag()
        RemoveBandwidthFilterWaves()
    End Sub

    Private Sub RemoveBandwidthFilterFlag()
        Dim item As MeasurementItem = _measurement.MeasurementItemCollection.Item(BandwidthFilterTriple)
        _measurement.MeasurementItemCollection.Remove(item)
    End Sub

    Private Sub RemoveBandwidthFilterWaves()
        Dim waveNodes As List(Of ValueOfWave) = GetAllWaveNodes()
        For Each node As ValueOfWave In waveNodes
            RemoveBandwidthFilteredWave(node)
        Next
    End Sub

    Private Shared Sub RemoveBandwidthFilteredWave(node As ValueOfWave)
        ' Every wave gets a fresh IdentityWave over its raw Data, whatever its AlteredWave was
        ' before, including alterations not made by the bandwidth filter.
        node.AlteredWave = New IdentityWave(node.Data)
    End Sub

    Public Function GetMeasurementId() As ValueOfMeasurementId
        ' Returns the first MeasurementId item's value, or Nothing when there is none or its
        ' result is not a ValueOfMeasurementId.
        Dim item As MeasurementItem = _measurement.MeasurementItemCollection.Items(StandardItemTypes.MeasurementId).FirstOrDefault
        If item IsNot Nothing Then
            Return TryCast(item.Result, ValueOfMeasurementId)
        End If
        Return Nothing
    End Function

    Public Function GetLinkToParentMeasurement() As ValueOfMeasurementId
        ' Same lookup as GetMeasurementId, for the link to a parent measurement.
        Dim item As MeasurementItem = _measurement.MeasurementItemCollection.Items(StandardItemTypes.MeasurementLink).FirstOrDefault
        If item IsNot Nothing Then
            Return TryCast(item.Result, ValueOfMeasurementId)
        End If
        Return Nothing
    End Function

    Public Sub SetIlluminanceResult(ByVal lux As Double) Implements IMeasurementWrapper.SetIlluminanceResult
        SetMeasurementResult(ItemTypes.IlluminanceRate, Sensors.Light, StandardUnits.Lux, lux)
    End Sub

    Public Sub SetLuminanceResult(ByVal candelaPerSquareMeter As Double) Implements IMeasurementWrapper.SetLuminanceResult
        SetMeasurementResult(ItemTypes.LuminanceRate, Sensors.Light, UnitDefinitions.CandelaPerSquareMeter, candelaPerSquareMeter)
    End Sub

    ''' <summary>
    ''' Marks the measurement as faulted and appends text to the Digitizer error message instead of
    ''' replacing it. With "A" already stored and text "B", the message becomes "A", a CRLF, then
    ''' "B"; with no message yet it is just "B".
    ''' </summary>
    Public Sub SetFaultAndAddToErrorDescription(ByVal text As String) Implements IMeasurementWrapper.SetFaultAndAddToErrorDescription
        SetMeasurementHealth(MeasurementHealth.Faulted)
        Dim additionalErrorDescription = GetPreviousErrorTextIfAny()
        If String.IsNullOrEmpty(additionalErrorDescription) Then
            additionalErrorDescription = text
        Else
            additionalErrorDescription += vbCrLf & text
        End If

        SetMeasurementResult(ItemTypes.ErrorMessage, Sensors.Digitizer, additionalErrorDescription)
    End Sub

    Private Function GetPreviousErrorTextIfAny() As String
        ' Starts as an empty string so a missing error item reads the same as an empty one, and
        ' the caller then stores text with no leading line break.
        Dim additionalErrorDescription As String = String.Empty
        Dim errorItemTriple As New MeasurementItemIdentifierTriple(ItemTypes.ErrorMessage, Sensors.Digitizer, _deviceType)
        If _measurement.MeasurementItemCollection.Contains(errorItemTriple) Then
            additionalErrorDescription = DirectCast(_measurement.MeasurementItemCollection.Item(errorItemTriple).Result, ValueOfString).Data
        End If
        Return additionalErrorDescription
    End Function

    Public Sub SetSensorOutOfRange(ByVal sensorType As SensorType) Implements IMeasurementWrapper.SetSensorOutOfRange
        ' Uses the Boolean overload, so the out-of-range marker is the DeltaSigmaSignalBad item
        ' set to True for that sensor.
        SetMeasurementResult(ItemTypes.DeltaSigmaSignalBad, sensorType, True)
    End Sub

    ''' <summary>
    ''' Dose ratios are computed before clamp ratios; both only read doses and the clamp integral
    ''' that earlier setters stored and write new items, so neither step depends on the other.
    ''' </summary>
    Public Sub CalculateAndAddSensorRatioResults() Implements IMeasurementWrapper.CalculateAndAddSensorRatioResults
        AddDoseSensorRatioResults()
        AddClampRatioResults()
    End Sub

    Private Sub AddDoseSensorRatioResults()
        Dim doseItemType = ItemTypes.Dose
        ' Each call divides the first sensor's dose by the second sensor's and stores the quotient
        ' under the first sensor.
        AddSimpleRatioResult(Sensors.DoseDiode, Sensors.Multi, doseItemType, ItemTypes.DoseRatioDDByAgms)
        AddSimpleRatioResult(Sensors.DoseDiode, Sensors.IonChamber, doseItemType, ItemTypes.DoseRatioDDByIC)
        AddSimpleRatioResult(Sensors.IonChamber, Sensors.Multi, doseItemType, ItemTypes.DoseRatioICByAgms)
    End Sub

    Private Sub AddSimpleRatioResult(baseSensorType As SensorType, divisorSensorType As SensorType,
                                      baseResultType As ItemType, ratioResultType As ItemType)
        ' Both values come from GetSensorNumericValue, so a missing item counts as 0 and the ratio
        ' is skipped. For example a DoseDiode dose of 0.002 Gy over a Multi dose of 0.001 Gy
        ' stores 2 as unitless DoseRatioDDByAgms with four significant digits.
        Dim baseValue = GetSensorNumericValue(baseResultType, baseSensorType)
        If baseValue = 0 Then Return
        Dim divisorValue = GetSensorNumericValue(baseResultType, divisorSensorType)
        If divisorValue = 0 Then Return
        Dim calculatedValue As Double = baseValue / divisorValue
        SetMeasurementResult(ratioResultType, baseSensorType, StandardUnits.Empty, calculatedValue)
    End Sub

    Private Sub AddClampRatioResults()
        Dim clampIntegralValue = GetClampIntegral()
        ' Without a clamp integral there is nothing to divide by, so none of the per-mAs ratios
        ' are written.
        If clampIntegralValue = 0 Then Return
        AddDoseClampRatioResult(Sensors.DoseDiode, clampIntegralValue)
        AddDoseClampRatioResult(Sensors.IonChamber, clampIntegralValue)
        AddDoseClampRatioResult(Sensors.Multi, clampIntegralValue)
        ' The DAP chamber is divided by the same clamp charge but writes DAP per mAs instead of
        ' dose per mAs.
        AddDapClampRatioResult(Sensors.DAPChamber, clampIntegralValue)
    End Sub

    Private Sub AddDoseClampRatioResult(sensorType As SensorType, baseCurrentRate As Double)
        AddClampRatioResult(sensorType, ItemTypes.Dose, ItemTypes.DosePermAs, UnitDefinitions.GrayPerMilliAs, baseCurrentRate)
    End Sub

    Private Sub AddDapClampRatioResult(sensorType As SensorType, baseCurrentRate As Double)
        AddClampRatioResult(sensorType, ItemTypes.DoseAreaProduct, ItemTypes.DoseAreaProductPermAs, UnitDefinitions.GraySquareMeterPermAs, baseCurrentRate)
    End Sub

    Private Sub AddClampRatioResult(sensorType As SensorType, baseType As ItemType, ratioType As ItemType,
                                    ratioUnit As AtomUnit, currentRate As Double)
        ' A sensor with no stored value is skipped, so only the sensors that were present get a
        ' per-mAs item.
        Dim baseValue = GetSensorNumericValue(baseType, sensorType)
        If baseValue = 0 Then Return
        ' The divisor is the clamp integral in ampere-seconds times 1000, which gives
        ' milliampere-seconds to match the per-mAs unit. For example 0.002 Gy over 0.1 As gives
        ' 0.002 / 100 = 0.00002 Gy per mAs. A negative result is dropped by SetNumericResult.
        Dim ratioValue As Double = baseValue / (currentRate * 1000)
        SetMeasurementResult(ratioType, sensorType, ratioUnit, ratioValue)
    End Sub
End Class
End Namespace
