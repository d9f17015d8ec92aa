' Wraps one SingleMeasurement and its MeasurementDevice, storing typed result items under
' identifier triples (item type, sensor type, device type) through a MeasurementManipulator and
' reading numeric ones back. Every write goes through the manipulator, which the Measurement
' setter rebuilds, so results always land in the currently assigned measurement. Derived results
' such as dose ratios and dose per current integral read doses already stored, so the dose and
' current results must be written first. Bandwidth filtering stores a flag item and gives each
' wave an altered, filtered copy, and removing the filter turns those copies back into identity
' waves. Error reporting builds one growing message item rather than adding a new item per error.
Imports Obdedex.BuildingBlocks
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.SignalProcessing

Partial Public Class MeasurementWrapper
    Implements IMeasurementWrapper

    ''' <summary>
    ''' Sample interval put on every wave that SetWave writes. Callers pass only the samples and a
    ''' start time, so all waves stored here share this interval.
    ''' </summary>
    Private Const StandardSampleInterval As Double = 0.0001024

    ''' <summary>
    ''' Triple of the flag item that marks a bandwidth filter as applied. It is built on each access
    ''' from the current device's type, and it matches the triple that SetBandwidthFilterHertzFlag
    ''' creates through the Integer overload with the Digitizer sensor.
    ''' </summary>
    Private ReadOnly Property BandwidthFilterTriple As MeasurementItemIdentifierTriple
        Get
            Return New MeasurementItemIdentifierTriple(ItemTypes.WaveBandwidthFilterHertz,
                                                       Sensors.Digitizer,
                                                       _Device.DeviceType)
        End Get
    End Property

    Private _measurement As SingleMeasurement
    ''' <summary>
    ''' Manipulator bound to _measurement. It is recreated whenever Measurement is assigned, so the
    ''' two refer to the same measurement as long as _measurement is only set through the property.
    ''' </summary>
    Private _manipulator As MeasurementManipulator
    ''' <summary>
    ''' Its DeviceType is the third part of every triple built in this class, so it must be set
    ''' before any setter or getter runs.
    ''' </summary>
    Private _Device As MeasurementDevice

    Public Property Device() As MeasurementDevice Implements IMeasurementWrapper.Device
        Get
            Return _Device
        End Get
        Set(ByVal value As MeasurementDevice)
            _Device = value
        End Set
    End Property

    Public Property Measurement() As SingleMeasurement Implements IMeasurementWrapper.Measurement
        Get
            Return _measurement
        End Get
        Set(ByVal value As SingleMeasurement)
            _measurement = value
            ' Rebuilding here keeps later writes pointed at the new measurement. Assigning
            ' _measurement directly would leave writes going to the old one.
            _manipulator = New MeasurementManipulator(_measurement)
        End Set
    End Property

    Public Sub New(ByVal measurement As SingleMeasurement, ByVal device As MeasurementDevice)

        ' Only the device is checked. The measurement goes straight to the property setter, which
        ' builds a manipulator from whatever is passed.
        If device Is Nothing Then Throw New ArgumentNullException("device")

        Me.Measurement = measurement
        Me.Device = device

    End Sub

    ''' <summary>
    ''' Removes at most one item: the first of the given type, whatever its sensor or device. Any
    ''' further items of that type stay in the collection.
    ''' </summary>
    Public Sub RemoveIfPresent(ByVal itemType As ItemType) Implements IMeasurementWrapper.RemoveIfPresent
        If itemType Is Nothing Then Return
        Dim itemList = _measurement.MeasurementItemCollection.Items(itemType)
        If itemList.Count > 0 Then _measurement.MeasurementItemCollection.Remove(itemList(0))
    End Sub

    ''' <summary>
    ''' A null triple or one not in the collection does nothing, so this can be called for items
    ''' that were never written.
    ''' </summary>
    Public Sub RemoveIfPresent(ByVal itemTriple As MeasurementItemIdentifierTriple) Implements IMeasurementWrapper.RemoveIfPresent
        If itemTriple Is Nothing Then Return
        If _measurement.MeasurementItemCollection.Contains(itemTriple) = False Then Return
        Dim item = _measurement.MeasurementItemCollection.Item(itemTriple)
        _measurement.MeasurementItemCollection.Remove(item)
    End Sub

    ''' <summary>
    ''' Keeps only the measurement id and the hierarchical index. The index items are read before
    ''' ClearAllExceptId so they can be added back after it. The whole sequence is passed as one
    ''' delegate to DispatchInvokeIfNecessary.
    ''' </summary>
    Public Sub FlushMeasurementItems() Implements IMeasurementWrapper.FlushMeasurementItems
        Obdedex.BuildingBlocks.DispatcherHelper.DispatchInvokeIfNecessary(Sub()
                                                                             Dim hierarchicalIndex = _measurement.MeasurementItemCollection.Items(StandardItemTypes.MeasurementHierarchicalIndex)
                                                                             _measurement.MeasurementItemCollection.ClearAllExceptId()
                                                                             _measurement.MeasurementItemCollection.AddOrSetRange(hierarchicalIndex)
                                                                         End Sub)
    End Sub

    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal precision As Integer, ByVal unit As AtomUnit, ByVal value As Double) Implements IMeasurementWrapper.SetMeasurementResult

        SetNumericResult(_manipulator, itemType, sensorType, precision, unit, value)

    End Sub

    ''' <summary>
    ''' Same as the overload above, with a fixed precision of 4.
    ''' </summary>
    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal unit As AtomUnit, ByVal value As Double) Implements IMeasurementWrapper.SetMeasurementResult

        SetNumericResult(_manipulator, itemType, sensorType, 4, unit, value)

    End Sub

    ''' <summary>
    ''' Negative values are dropped silently: nothing is stored and any existing item keeps its old
    ''' value, while zero is stored. For example, -0.5 returns at once and 0.0 is written. The
    ''' manipulator is a parameter, but the triple and device always come from this wrapper.
    ''' </summary>
    Public Sub SetNumericResult(ByVal manipulator As MeasurementManipulator, ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal precision As Integer, ByVal unit As AtomUnit, ByVal value As Double) Implements IMeasurementWrapper.SetNumericResult


        If value < 0 Then Return

        Dim triple = New MeasurementItemIdentifierTriple(itemType, sensorType, _Device.DeviceType)
        Dim valueItem = manipulator.GetOrCreateItemWithValueType(triple, _Device, GetType(ValueOfDouble), precision, unit)

        valueItem.Result.SetData(value)

    End Sub

    ''' <summary>
    ''' The value object is handed over as is, and the manipulator builds the item's identity from
    ''' the type, sensor and device.
    ''' </summary>
    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As ValueBase) Implements IMeasurementWrapper.SetMeasurementResult

        _manipulator.GetOrCreateItemWithValue(itemType, sensorType, _Device, value)

    End Sub


    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As Boolean) Implements IMeasurementWrapper.SetMeasurementResult

        SetBooleanResult(itemType, sensorType, value)

    End Sub

    ''' <summary>
    ''' Gets or creates a Boolean-typed item for the triple, then sets its data through the cast
    ''' result. The Boolean, String, Integer and SensorType overloads below follow the same pattern
    ''' with their own value types.
    ''' </summary>
    Public Sub SetBooleanResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As Boolean) Implements IMeasurementWrapper.SetBooleanResult


        Dim triple = New MeasurementItemIdentifierTriple(itemType, sensorType, _Device.DeviceType)
        Dim valueItem = _manipulator.GetOrCreateItemWithValueType(triple, _Device, GetType(ValueOfBoolean))

        Dim valueNode = CType(valueItem.Result, ValueOfBoolean)
        valueNode.SetData(value)

    End Sub

    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As String) Implements IMeasurementWrapper.SetMeasurementResult

        Dim triple = New MeasurementItemIdentifierTriple(itemType, sensorType, _Device.DeviceType)
        Dim valueItem = _manipulator.GetOrCreateItemWithValueType(triple, _Device, GetType(ValueOfString))

        Dim valueNode = CType(valueItem.Result, ValueOfString)
        valueNode.SetData(value)

    End Sub

    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As Integer) Implements IMeasurementWrapper.SetMeasurementResult

        Dim triple = New MeasurementItemIdentifierTriple(itemType, sensorType, _Device.DeviceType)
        Dim valueItem = _manipulator.GetOrCreateItemWithValueType(triple, _Device, GetType(ValueOfInteger))

        Dim valueNode = CType(valueItem.Result, ValueOfInteger)
        valueNode.SetData(value)

    End Sub

    ''' <summary>
    ''' Not part of IMeasurementWrapper. It stores a sensor type as the value of the item.
    ''' </summary>
    Public Sub SetMeasurementResult(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal value As SensorType)

        Dim triple = New MeasurementItemIdentifierTriple(itemType, sensorType, _Device.DeviceType)
        Dim valueItem = _manipulator.GetOrCreateItemWithValueType(triple, _Device, GetType(ValueOfSensorType))

        Dim valueNode = CType(valueItem.Result, ValueOfSensorType)
        valueNode.SetData(value)
    End Sub

    Public Sub SetMeasurementWave(ByVal itemType As ItemType, ByVal sensorType As SensorType, ByVal unit As AtomUnit, ByVal wave As Single(), ByVal startTime As Double) Implements IMeasurementWrapper.SetMeasurementWave

        SetWave(itemType, sensorType, unit, wave, startTime)

    End Sub

    ''' <summary>
    ''' Each call replaces the wave data of the triple's item with a new WaveData built from the
    ''' samples, the given start time and StandardSampleInterval. The item is created with precision
    ''' 4 and the given unit if it is missing.
    ''' </summary>
    Private Sub SetWave(ByVal itemType As ItemType,
                        ByVal sensorType As SensorType,
                        ByVal unit As AtomUnit,
                        ByVal wave() As Single, ByVal startTime As Double)

        Dim waveTriple = New MeasurementItemIdentifierTriple(itemType, sensorType, _Device.DeviceType)
        Dim waveItem = _manipulator.GetOrCreateItemWithValueType(waveTriple, _Device, GetType(ValueOfWave), 4, unit)
        Dim waveNode = CType(waveItem.Result, ValueOfWave)
        Dim updatedWaveData = New WaveData(wave, startTime, StandardSampleInterval)
        waveNode.SetData(updatedWaveData)

    End Sub

    ''' <summary>
    ''' The kV wave is always filed under the Multi sensor with UnitDefinitions.Volt as its unit.
    ''' </summary>
    Public Sub SetMeasurementKVWave(ByVal wave() As Single, ByVal startTime As Double) Implements IMeasurementWrapper.SetMeasurementKVWave

        SetWave(ItemTypes.KVWave, Sensors.Multi, UnitDefinitions.Volt, wave, startTime)

    End Sub

    Public Sub SetDoseSensorResults(ByVal sensorType As SensorType,
                                ByVal integral As Double,
                                ByVal rate As Double,
                                ByVal doseRateWave As Single(),
                                ByVal pulsed As Double,
                                ByVal waveStartTime As Double) Implements IMeasurementWrapper.SetDoseSensorResults

        ' A zero integral writes none of the three dose items. A nonzero one writes Dose and
        ' TotalDose with the same value, plus DosePerTotalDose as 1. A negative integral passes
        ' this test, but SetNumericResult then drops both doses while still storing the ratio 1.
        If integral <> 0 Then
            SetMeasurementResult(ItemTypes.Dose, sensorType, StandardUnits.Gray, integral)
            SetMeasurementResult(ItemTypes.TotalDose, sensorType, StandardUnits.Gray, integral)
            SetMeasurementResult(ItemTypes.DosePerTotalDose, sensorType, StandardUnits.Empty, 1)
        End If
        ' The rate is written only when it is nonzero, and the dose rate wave only when it is
        ' non-null, with waveStartTime as its start.
        If rate <> 0 Then SetMeasurementResult(ItemTypes.DoseRate, sensorType, StandardUnits.GrayPerSecond, rate)
        If doseRateWave IsNot Nothing Then SetMeasurementWave(ItemTypes.DoseRateWave, sensorType, StandardUnits.GrayPerSecond, doseRateWave, waveStartTime)

        ' Dose per pulse needs a strictly positive value. For example, integral 0.002, rate 0, no
        ' wave and pulsed 0 store only Dose, TotalDose and DosePerTotalDose.
        If pulsed > 0 Then
            SetMeasurementResult(ItemTypes.DosePerPulse, sensorType, StandardUnits.Gray, pulsed)
        End If

    End Sub

    Public Sub SetmASensorResults(ByVal integral As Double,
                                ByVal rate As Double,
                                ByVal wave As Single(),
                                ByVal waveStartTime As Double) Implements IMeasurementWrapper.SetmASensorResults

        ' Unlike the dose method, integral and rate are written without a zero check, so zeros are
        ' stored here. Negatives are still dropped by SetNumericResult.
        SetMeasurementResult(ItemTypes.Current, Sensors.mA, UnitDefinitions.AmpereSecond, integral)
        SetMeasurementResult(ItemTypes.CurrentRate, Sensors.mA, StandardUnits.Ampere, rate)
        If wave IsNot Nothing Then SetMeasurementWave(ItemTypes.CurrentWave, Sensors.mA, StandardUnits.Ampere, wave, waveStartTime)

    End Sub

    ''' <summary>
    ''' Returns 0 when no Dose item exists for this sensor and device.
    ''' </summary>
    Public Function GetSensorDose(ByVal sensorType As SensorType) As Double Implements IMeasurementWrapper.GetSensorDose

        Return GetSensorNumericValue(ItemTypes.Dose, sensorType)

    End Function

    Public Function GetClampIntegral() As Double Implements IMeasurementWrapper.GetClampIntegral

        ' The clamp integral is the Current item of the mA sensor, which SetmASensorResults
        ' writes.
        Return GetSensorNumericValue(ItemTypes.Current, Sensors.mA)

    End Function

    ''' <summary>
    ''' A missing item yields 0, so callers cannot tell a missing result from a stored zero. An item
    ''' that exists is cast to ValueOfDouble.
    ''' </summary>
    Public Function GetSensorNumericValue(ByVal itemType As ItemType, ByVal sensorType As SensorType) As Double Implements IMeasurementWrapper.GetSensorNumericValue

        Dim value As Double
        Dim triple = New MeasurementItemIdentifierTriple(itemType, sensorType, _Device.DeviceType)
        If _measurement.MeasurementItemCollection.Contains(triple) Then
            value = CType(_measurement.MeasurementItemCollection.Item(triple).Result, ValueOfDouble).Data
        Else
            value = 0
        End If

        Return value

    End Function

    Public Sub AddMeasurementItem(ByVal item As MeasurementItem) Implements IMeasurementWrapper.AddMeasurementItem

        ' Passes the given item itself, together with its result type, to the manipulator.
        _manipulator.GetOrCreateItemWithValueType(item, item.Result.GetType)

    End Sub

    Public Sub AddClonedMeasurementItem(ByVal item As MeasurementItem) Implements IMeasurementWrapper.AddClonedMeasurementItem

        ' Gets or creates an item with the same triple in this measurement, then copies the source
        ' item's data into it.
        Dim newItem = GetClonedItem(item)
        newItem.Result.SetData(item.Result.Data)

    End Sub

    ''' <summary>
    ''' Values that carry a unit keep that unit in the copy. Other values are created from their
    ''' runtime type alone. In both cases the device is this wrapper's device, not the source
    ''' item's.
    ''' </summary>
    Private Function GetClonedItem(ByVal item As MeasurementItem) As MeasurementItem

        Dim triple = item.IdentifierTriple
        Dim valueWithUnit = TryCast(item.Result, IHaveAUnit)
        If valueWithUnit IsNot Nothing Then
            Return GetClonedItemWithUnit(item, valueWithUnit, triple)
        Else
            Return _manipulator.GetOrCreateItemWithValueType(triple, Device, item.Result.GetType)
        End If

    End Function

    ''' <summary>
    ''' Double values keep their SignificantDigits. Any other unit-bearing value type gets precision
    ''' 3.
    ''' </summary>
    Private Function GetClonedItemWithUnit(ByVal item As MeasurementItem, ByVal unitValue As IHaveAUnit, ByVal id As MeasurementItemIdentifierTriple) As MeasurementItem

        Dim resultAsDouble = TryCast(item.Result, ValueOfDouble)
        If resultAsDouble IsNot Nothing Then
            Return _manipulator.GetOrCreateItemWithValueType(id, Device, item.Result.GetType, resultAsDouble.SignificantDigits, unitValue.Unit)
        Else
            Return _manipulator.GetOrCreateItemWithValueType(id, Device, item.Result.GetType, 3, unitValue.Unit)
        End If

    End Function

    Public Sub AddClampRatiosResult() Implements IMeasurementWrapper.AddClampRatiosResult

        Dim clampIntegral = GetClampIntegral()
        ' A zero clamp integral skips all three ratios, which keeps zero out of the divisor in
        ' AddClampRatioResult.
        If clampIntegral <> 0 Then
            AddClampRatioResult(Sensors.DoseDiode, clampIntegral)
            AddClampRatioResult(Sensors.IonChamber, clampIntegral)
            AddClampRatioResult(Sensors.Multi, clampIntegral)
        End If

    End Sub

    ''' <summary>
    ''' Called with the clamp integral as baseCurrentRate. The ratio is dose / (baseCurrentRate *
    ''' 1000): dose 0.002 and integral 0.5 give 0.002 / 500 = 0.000004. A sensor with no stored
    ''' dose, read as 0, gets no ratio item.
    ''' </summary>
    Public Sub AddClampRatioResult(ByVal sensorType As SensorType, ByVal baseCurrentRate As Double) Implements IMeasurementWrapper.AddClampRatioResult

        Dim doseRate = GetSensorDose(sensorType)

        If doseRate <> 0 Then
            Dim clampRatio = doseRate / (baseCurrentRate * 1000)
            SetMeasurementResult(ItemTypes.DosePermAs, sensorType, UnitDefinitions.GrayPerMilliAs, clampRatio)
        End If

    End Sub

    Public Sub RemoveIfPresent(ByVal itemType As ItemType, ByVal sensorType As SensorType) Implements IMeasurementWrapper.RemoveIfPresent

        ' Builds the triple from this wrapper's device type and removes that item if present.
        Dim triple = New MeasurementItemIdentifierTriple(itemType, sensorType, Device.DeviceType)
        RemoveIfPresent(triple)

    End Sub

    Public Sub SetMeasurementState(ByVal measurementState As MeasurementState) Implements IMeasurementWrapper.SetMeasurementState

        ' State and health are set on the measurement through the manipulator, not stored as
        ' items.
        _manipulator.SetState(measurementState)

    End Sub

    Public Sub SetMeasurementHealth(ByVal measurementHealth As MeasurementHealth) Implements IMeasurementWrapper.SetMeasurementHealth

        _manipulator.SetHealth(measurementHealth)

    End Sub

    Public Sub SetWaveSuppression(ByVal sensorType As SensorType, ByVal suppressWave As Boolean, ByVal waveMessageId As String) Implements IMeasurementWrapper.SetWaveSuppression

        ' The suppression flag and the message id are stored as two separate items under the same
        ' sensor.
        SetBooleanResult(ItemTypes.SuppressWave, sensorType, suppressWave)
        SetMeasurementResult(ItemTypes.WaveWarningMessage, sensorType, waveMessageId)

    End Sub

    ''' <summary>
    ''' Not part of IMeasurementWrapper. The comment is filed under Sensors.Null, so it is not tied
    ''' to a sensor.
    ''' </summary>
    Public Sub SetUserComment(ByVal comment As String)

        SetMeasurementResult(ItemTypes.UserComment, Sensors.Null, comment)

    End Sub

    ''' <summary>
    ''' Every field goes under the Multi sensor except Modality, which uses Sensors.Null. The Guid,
    ''' anode, filter and modality are stored as strings, and IssueDate goes to whichever overload
    ''' matches its type.
    ''' </summary>
    Public Sub AddMultisensorBaseCalibrationInfo(ByVal tuple As MultisensorCalibrationAndCorrection) Implements IMeasurementWrapper.AddMultisensorBaseCalibrationInfo

        SetMeasurementResult(ItemTypes.CalibrationTitle, Sensors.Multi, tuple.Name)
        SetMeasurementResult(ItemTypes.CalibrationName, Sensors.Multi, tuple.Calibration.Name)
        SetMeasurementResult(ItemTypes.CalibrationGuid, Sensors.Multi, tuple.Calibration.Guid.ToString)
        SetMeasurementResult(ItemTypes.CalibrationDate, Sensors.Multi, tuple.Calibration.IssueDate)
        SetMeasurementResult(ItemTypes.TubeAnode, Sensors.Multi, tuple.Anode.ToString)
        SetMeasurementResult(ItemTypes.TubeFilter, Sensors.Multi, tuple.Filter.ToString)
        SetMeasurementResult(ItemTypes.Modality, Sensors.Null, tuple.Modality.ToString)

    End Sub

    Public Sub AddMultisensorBaseCorrectionInfo(ByVal tuple As MultisensorCalibrationAndCorrection) Implements IMeasurementWrapper.AddMultisensorBaseCorrectionInfo

        ' An empty correction writes nothing, and correction items written earlier are not
        ' removed.
        If TypeOf (tuple.Correction) Is EmptyMultiSensorCorrection Then Return
        SetMeasurementResult(ItemTypes.CorrectionName, Sensors.Multi, tuple.Correction.Name)
        SetMeasurementResult(ItemTypes.CorrectionGuid, Sensors.Multi, tuple.Correction.Guid.ToString)

    End Sub

    Public Sub SetBandwidthFilterHertz(ByVal bandwidthHertz As Integer) Implements IMeasurementWrapper.SetBandwidthFilterHertz

        ' With no wave items, neither the flag nor any filter is set, so IsBandwidthFilterEnabled
        ' stays false. The flag is written before the waves are filtered.
        Dim waveNodes = GetAllWaveNodes()
        If waveNodes.Count <= 0 Then Return
        SetBandwidthFilterHertzFlag(bandwidthHertz)
        FilterWavesForBandwidth(waveNodes, bandwidthHertz)

    End Sub

    Private Sub SetBandwidthFilterHertzFlag(ByVal bandwidthHertz As Integer)

        SetMeasurementResult(ItemTypes.WaveBandwidthFilterHertz, Sensors.Digitizer, bandwidthHertz)

    End Sub

    Private Sub FilterWavesForBandwidth(ByVal waveNodes As List(Of ValueOfWave), ByVal bandwidthHertz As Integer)

        For Each node In waveNodes
            FilterWaveForBandwidth(node, bandwidthHertz)
        Next

    End Sub

    ''' <summary>
    ''' The first filtering replaces an identity altered wave with a BandwidthFilteredWave over the
    ''' node's data. Later calls reuse that object, and the filter actions read its
    ''' OriginalWaveData, so each pass filters the original samples rather than the previous output.
    ''' Volt waves are recognised by reference identity with StandardUnits.Volt and get the kV
    ''' filter, and all other units get the common one.
    ''' </summary>
    Private Sub FilterWaveForBandwidth(ByVal node As ValueOfWave, ByVal bandwidthHertz As Integer)
        Dim waveFilter As BandwidthFilteredWave = Nothing
        If TypeOf (node.AlteredWave) Is IdentityWave Then
            waveFilter = New BandwidthFilteredWave(node.Data)
            node.AlteredWave = waveFilter
        Else
            waveFilter = CType(node.AlteredWave, BandwidthFilteredWave)
        End If
        Dim filterAction As Action(Of BandwidthFilteredWave) = Nothing
        If node.Unit Is StandardUnits.Volt Then
            filterAction = GetFilterActionForVolt(bandwidthHertz)
        Else
            filterAction = GetFilterActionForCommon(bandwidthHertz)
        End If
        CType(node.AlteredWave, BandwidthFilteredWave).FilterWave(filterAction)
    End Sub

    ''' <summary>
    ''' Returns a delegate that captures bandwidthHertz. It filters the original samples with
    ''' WaveBandwidthFilter and stores the resulting samples, their interval and the bandwidth in
    ''' the filtered wave.
    ''' </summary>
    Private Shared Function GetFilterActionForCommon(ByVal bandwidthHertz As Integer) As Action(Of BandwidthFilteredWave)

        Return Sub(filteredWave)
                   Dim originalWaveSamples = New WaveSamples With {.Wave = filteredWave.OriginalWaveData.Wave, .SampleInterval = filteredWave.OriginalWaveData.SampleInterval}
                   Dim filter = New WaveBandwidthFilter(originalWaveSamples, bandwidthHertz)
                   Dim filteredSamples = filter.Filter
                   filteredWave.SetValues(filteredSamples.Wave, filteredSamples.SampleInterval, bandwidthHertz)
               End Sub

    End Function

    ''' <summary>
    ''' Same shape as GetFilterActionForCommon, differing only in using KVWaveBandwidthFilter.
    ''' </summary>
    Private Shared Function GetFilterActionForVolt(ByVal bandwidthHertz As Integer) As Action(Of BandwidthFilteredWave)

        Return Sub(filteredWave)
                   Dim originalWaveSamples = New WaveSamples With {.Wave = filteredWave.OriginalWaveData.Wave, .SampleInterval = filteredWave.OriginalWaveData.SampleInterval}
                   Dim filter = New KVWaveBandwidthFilter(originalWaveSamples, bandwidthHertz)
                   Dim filteredSamples = filter.Filter
                   filteredWave.SetValues(filteredSamples.Wave, filteredSamples.SampleInterval, bandwidthHertz)
               End Sub

    End Function

    ''' <summary>
    ''' Collects the values of all items in the Wave category. Items whose result is not a
    ''' ValueOfWave are skipped, so the returned new list may be empty.
    ''' </summary>
    Private Function GetAllWaveNodes() As List(Of ValueOfWave)
        Dim waveItems = _measurement.MeasurementItemCollection.Items(StandardItemTypeCategories.Wave)
        Dim waveNodes = New List(Of ValueOfWave)
        For Each item In waveItems
            Dim node = TryCast(item.Result, ValueOfWave)
            If node IsNot Nothing Then waveNodes.Add(node)
        Next

        Return waveNodes
    End Function

    ''' <summary>
    ''' Tests only whether the flag item exists, not its stored value.
    ''' </summary>
    Public Function IsBandwidthFilterEnabled() As Boolean Implements IMeasurementWrapper.IsBandwidthFilterEnabled

        If _measurement.MeasurementItemCollection.Contains(BandwidthFilterTriple) = True Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function IsExtractedMeasurement() As Boolean Implements IMeasurementWrapper.IsExtractedMeasurement

        ' True when any VirtualMeasurementFlag item is present, whatever its value.
        If _measurement.MeasurementItemCollection.Contains(StandardItemTypes.VirtualMeasurementFlag) = True Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function GetBandwidthFilterHertz() As Integer Implements IMeasurementWrapper.GetBandwidthFilterHertz

        ' No presence check is made here, so call this only after IsBandwidthFilterEnabled returns
        ' true.
        Return CType(_measurement.MeasurementItemCollection.Item(BandwidthFilterTriple).Result, ValueOfInteger).Data

    End Function

    Public Sub RemoveBandwidthFilter() Implements IMeasurementWrapper.RemoveBandwidthFilter

        ' Without the flag this does nothing, so waves altered by other means are left as they
        ' are.
        If IsBandwidthFilterEnabled() = False Then Return
        RemoveBandwidthFilterFlagAndWaves()

    End Sub

    Private Sub RemoveBandwidthFilterFlagAndWaves()

        ' The flag is removed first, then every wave node is reset.
        RemoveBandwidthFilterFlag()
        RemoveBandwidthFilterWaves()

    End Sub

    Private Sub RemoveBandwidthFilterFlag()

        Dim item = _measurement.MeasurementItemCollection.Item(BandwidthFilterTriple)
        _measurement.MeasurementItemCollection.Remove(item)

    End Sub

    Private Sub RemoveBandwidthFilterWaves()
        Dim waveNodes = GetAllWaveNodes()
        For Each node In waveNodes
            RemoveBandwidthFilteredWave(node)
        Next
    End Sub

    Private Sub RemoveBandwidthFilteredWave(ByVal node As ValueOfWave)
        ' Discards any filtered wave by pointing AlteredWave at a new IdentityWave over the node's
        ' data.
        node.AlteredWave = New IdentityWave(node.Data)
    End Sub

    Public Sub CreateAndAddDoseRatios() Implements IMeasurementWrapper.CreateAndAddDoseRatios

        ' Writes all six ordered ratios among the three sensors, each stored under its base
        ' sensor. For example, Multi dose 0.004 and DoseDiode dose 0.002 give DoseRatioAgmsByDD 2
        ' and DoseRatioDDByAgms 0.5.
        AddDoseRatioResult(Sensors.Multi, Sensors.DoseDiode, ItemTypes.DoseRatioAgmsByDD)
        AddDoseRatioResult(Sensors.Multi, Sensors.IonChamber, ItemTypes.DoseRatioAgmsByIC)
        AddDoseRatioResult(Sensors.DoseDiode, Sensors.Multi, ItemTypes.DoseRatioDDByAgms)
        AddDoseRatioResult(Sensors.DoseDiode, Sensors.IonChamber, ItemTypes.DoseRatioDDByIC)
        AddDoseRatioResult(Sensors.IonChamber, Sensors.Multi, ItemTypes.DoseRatioICByAgms)
        AddDoseRatioResult(Sensors.IonChamber, Sensors.DoseDiode, ItemTypes.DoseRatioICByDD)

    End Sub

    Private Sub AddDoseRatioResult(ByVal baseSensorType As SensorType, ByVal divisorSensorType As SensorType, ByVal ratioItemType As ItemType)

        Dim baseDose = GetSensorDose(baseSensorType)
        ' A zero or missing dose on either side skips that ratio, so no division by zero occurs.
        If baseDose = 0 Then Return
        Dim divisorDose = GetSensorDose(divisorSensorType)
        If divisorDose = 0 Then Return
        Dim ratio = baseDose / divisorDose
        SetMeasurementResult(ratioItemType, baseSensorType, StandardUnits.Empty, ratio)

    End Sub

    Public Function GetMeasurementId() As ValueOfMeasurementId

        Dim measurementId As ValueOfMeasurementId = Nothing
        ' Only the first MeasurementId item is read. The method returns Nothing when there is none
        ' or when its result is not a ValueOfMeasurementId.
        Dim firstOrDefault = _measurement.MeasurementItemCollection.Items(StandardItemTypes.MeasurementId).FirstOrDefault()
        If firstOrDefault IsNot Nothing Then measurementId = TryCast(firstOrDefault.Result, ValueOfMeasurementId)

        Return measurementId

    End Function

    Public Function GetLinkToParentMeasurement() As ValueOfMeasurementId

        Dim linkToParentMeasurement As ValueOfMeasurementId = Nothing
        ' Same lookup as GetMeasurementId, for the first MeasurementLink item.
        Dim firstOrDefault = _measurement.MeasurementItemCollection.Items(StandardItemTypes.MeasurementLink).FirstOrDefault()
        If firstOrDefault IsNot Nothing Then linkToParentMeasurement = TryCast(firstOrDefault.Result, ValueOfMeasurementId)

        Return linkToParentMeasurement

    End Function

    Public Sub SetIlluminanceResult(ByVal lux As Double) Implements IMeasurementWrapper.SetIlluminanceResult

        ' Negative lux values are dropped by SetNumericResult, as for every Double result.
        SetMeasurementResult(ItemTypes.IlluminanceRate, Sensors.Light, StandardUnits.Lux, lux)

    End Sub


    Public Sub SetLuminanceResult(ByVal candelaPerSquareMeter As Double) Implements IMeasurementWrapper.SetLuminanceResult

        SetMeasurementResult(ItemTypes.LuminanceRate, Sensors.Light, UnitDefinitions.CandelaPerSquareMeter, candelaPerSquareMeter)

    End Sub

    Public Sub SetLightIsOutOfRange() Implements IMeasurementWrapper.SetLightIsOutOfRange
        ' Each sensor has its own DeltaSigmaSignalBad item. These out-of-range methods only ever
        ' write True; clearing a flag takes RemoveIfPresent or a write of False.
        SetMeasurementResult(ItemTypes.DeltaSigmaSignalBad, Sensors.Light, True)

    End Sub

    Public Sub SetFaultAndAddToErrorDescription(ByVal text As String) Implements IMeasurementWrapper.SetFaultAndAddToErrorDescription

        ' Marks the measurement faulty, then appends the text to any existing error message on a
        ' new CRLF line. The first call stores the text alone, and existing "A" plus text "B"
        ' becomes "A", CRLF, "B".
        SetMeasurementHealth(MeasurementHealth.Faulty)
        Dim newPart = GetErrorText()
        If String.IsNullOrEmpty(newPart) Then
            newPart = text
        Else
            newPart &= vbCrLf & text
        End If
        SetMeasurementResult(ItemTypes.ErrorMessage, Sensors.Digitizer, newPart)

    End Sub

    ''' <summary>
    ''' Reads the Digitizer error message for this device type, or the empty string when the item is
    ''' absent.
    ''' </summary>
    Private Function GetErrorText() As String
        Dim triple = New MeasurementItemIdentifierTriple(ItemTypes.ErrorMessage, Sensors.Digitizer, _Device.DeviceType)
        If _measurement.MeasurementItemCollection.Contains(triple) Then
            Return CType(_measurement.MeasurementItemCollection.Item(triple).Result, ValueOfString).Data
        Else
            Return String.Empty
        End If
    End Function

    Public Sub SetDoseDiodeIsOutOfRange() Implements IMeasurementWrapper.SetDoseDiodeIsOutOfRange

        ' Sets the out-of-range flag for the dose diode in the same way as SetLightIsOutOfRange.
        SetMeasurementResult(ItemTypes.DeltaSigmaSignalBad, Sensors.DoseDiode, True)

    End Sub

    Public Sub SetIonChamberIsOutOfRange() Implements IMeasurementWrapper.SetIonChamberIsOutOfRange

        SetMeasurementResult(ItemTypes.DeltaSigmaSignalBad, Sensors.IonChamber, True)

    End Sub

    Public Sub SetClampIsOutOfRange() Implements IMeasurementWrapper.SetClampIsOutOfRange

        ' Uses the mA sensor, the same one that holds the clamp current results.
        SetMeasurementResult(ItemTypes.DeltaSigmaSignalBad, Sensors.mA, True)

    End Sub

    Public Sub SetAgmsIsOutOfRange() Implements IMeasurementWrapper.SetAgmsIsOutOfRange

        SetMeasurementResult(ItemTypes.DeltaSigmaSignalBad, Sensors.Multi, True)

    End Sub

End Class
