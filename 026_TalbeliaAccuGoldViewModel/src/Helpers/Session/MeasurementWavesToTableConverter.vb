' Builds a spreadsheet-style cell table from measurement waves that must share one start time and
' sample interval. Convert checks that the waves match, then writes three header rows: item label,
' sensor label and unit. It then writes one row per sample, holding the index, the time and each
' wave's value. Column order comes from a fixed shared list that the shared constructor fills.
' Input waves are matched to those columns, and any column without a wave stays blank. A shared
' unit dictionary, set through FormatUnit, scales sample values and prefixes unit symbols for
' every later conversion.
Imports System.Globalization
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.BuildingBlocks.ExcelWrapper
Imports Obdedex.MeasurementFramework.Values

Namespace Helpers.Session
''' <summary>
''' Converts waves to table format
''' </summary>
Public NotInheritable Class MeasurementWavesToTableConverter

    ''' <summary>
    ''' Maps a unit to a scale factor (Item1), which multiplies every sample, and a text (Item2),
    ''' which goes before the unit symbol in the header; units without an entry are written as they
    ''' are.
    ''' </summary>
    Private Shared ReadOnly _unitFormatDictionary As New Dictionary(Of AtomUnit, Tuple(Of Double, String))
    ''' <summary>
    ''' Each entry pairs an item type and a sensor type with the AccuGold USB device type, so an
    ''' input item fills a column only if its identifier triple equals that entry.
    ''' </summary>
    Private Shared ReadOnly _waveColumnOrder As New List(Of MeasurementItemIdentifierTriple)

    ''' <summary>
    ''' The getter returns Nothing for a unit without an entry; the setter adds or overwrites, so
    ''' the last value set for a unit wins and affects all later conversions.
    ''' </summary>
    Public Shared Property FormatUnit(ByVal unit As AtomUnit) As Tuple(Of Double, String)
        Get
            If Not _unitFormatDictionary.ContainsKey(unit) Then
                Return Nothing
            End If

            Return _unitFormatDictionary(unit)
        End Get

        Set(ByVal value As Tuple(Of Double, String))
            If _unitFormatDictionary.ContainsKey(unit) Then
                _unitFormatDictionary(unit) = value
            Else
                _unitFormatDictionary.Add(unit, value)
            End If
        End Set
    End Property

    Private Sub New()
        'Aus anderen Assemblies nicht aufrufen!
    End Sub

    ''' <summary>
    ''' Runs once before any shared member is used, so Convert always sees the full column list.
    ''' </summary>
    Shared Sub New()
        InitializeWaveColumnOrderList()

    End Sub

    ''' <summary>
    ''' Converts waves to table format
    ''' </summary>
    ''' <param name="waveItems">Waves to convert</param>
    ''' <returns>Waves in table format</returns>
    ''' <exception cref="WavesAreNotCompatibleException">If waves are not compatible</exception>
    Public Shared Function Convert(ByVal waveItems As IEnumerable(Of MeasurementItem)) As ICellCollection

        ' An empty sequence passes this check, but the First call below then throws.
        AssertThatWavesAreCompatible(waveItems)

        Dim table = New CellCollection()

        AddHeaderNameLine(table)
        AddHeaderSensorLine(table)

        ' Both values come from the first item only, which is valid because the check above made
        ' every item match it.
        Dim waveStartTime As Double = GetWaveStartTime(waveItems.First())
        Dim sampleInterval As Double = GetWaveSampleInterval(waveItems.First())

        ' The result holds one entry per column, with MeasurementItem.Empty() filling gaps, so the
        ' unit row and the data columns line up with the two header rows.
        Dim sortedWav As List(Of MeasurementItem) = ArrangeInCorrectOrder(waveItems)

        AddHeaderUnitLine(table, sortedWav)
        AddWaveEntries(table, sortedWav, waveStartTime, sampleInterval)

        Return table
    End Function

    Private Shared Sub InitializeWaveColumnOrderList()
        AddWaveColumn(ItemTypes.DoseRateWave, Sensors.Multi)
        AddWaveColumn(ItemTypes.DoseRateWave, Sensors.IonChamber)
        AddWaveColumn(ItemTypes.DoseAreaProductRateWave, Sensors.DAPChamber)
        AddWaveColumn(ItemTypes.DoseLengthProductRateWave, Sensors.DLPChamber)
        AddWaveColumn(ItemTypes.DoseRateWave, Sensors.DoseDiode)
        AddWaveColumn(ItemTypes.KVWave, Sensors.Multi)
        AddWaveColumn(ItemTypes.CurrentWave, Sensors.mA)
        AddWaveColumn(ItemTypes.DoseAreaProductRateWave, Sensors.DAPCheckPlus)
        AddWaveColumn(ItemTypes.KVWave, Sensors.Dynalyzer)
    End Sub

    Private Shared Sub AddWaveColumn(ByVal waveType As ItemType, ByVal sensorType As SensorType)
        Dim triple = New MeasurementItemIdentifierTriple(waveType, sensorType, DeviceTypes.AccuGoldUsbDevice)
        _waveColumnOrder.Add(triple)
    End Sub

    Private Shared Sub AssertThatWavesAreCompatible(ByVal waveItems As IEnumerable(Of MeasurementItem))
        For Each item In waveItems
            ' Each item, including the first itself, is compared with the first item.
            AssertThatStartTimeAndIntervalsMatch(item, waveItems.First())
        Next
    End Sub

    Private Shared Sub AssertThatStartTimeAndIntervalsMatch(ByVal actual As MeasurementItem, ByVal expected As MeasurementItem)
        Dim expectedStartTime As Double = GetWaveStartTime(expected)
        Dim actualStartTime As Double = GetWaveStartTime(actual)
        ' Exact Double equality is used, so 0.1 and 0.1000001 count as a mismatch.
        If Not expectedStartTime = actualStartTime Then Throw New WavesAreNotCompatibleException("Start time does not match!")

        Dim expectedInterval As Double = GetWaveSampleInterval(expected)
        Dim actualInterval As Double = GetWaveSampleInterval(actual)
        If Not expectedInterval = actualInterval Then Throw New WavesAreNotCompatibleException("Interval does not match!")
    End Sub

    Private Shared Function GetWaveStartTime(ByVal waveItem As MeasurementItem) As Double
        Dim value = DirectCast(waveItem.Result, ValueOfWave)
        ' A wave without data reports 0, so it is compatible only with waves that also start at 0
        ' or also lack data.
        If (value.Data Is Nothing) Then Return 0
        Return value.AlteredWave.StartTime
    End Function

    Private Shared Function GetWaveSampleInterval(ByVal waveItem As MeasurementItem) As Double
        Dim value = DirectCast(waveItem.Result, ValueOfWave)
        If (value.Data Is Nothing) Then Return 0
        Return value.AlteredWave.SampleInterval
    End Function

    Private Shared Sub AddHeaderNameLine(ByVal table As CellCollection)
        ' The two leading columns are for the sample index and the time.
        Dim waveNames As List(Of Object) = New List(Of Object)() From {"Index", "Time"}

        For Each key In _waveColumnOrder
            waveNames.Add(key.ItemType.LabelResource.Label)
        Next

        table.Add(waveNames)
    End Sub
    Private Shared Sub AddHeaderSensorLine(ByVal table As CellCollection)
        ' Blank cells sit under the Index and Time columns.
        Dim waveNames As List(Of Object) = New List(Of Object) From {"", ""}

        For Each key In _waveColumnOrder
            waveNames.Add(key.SensorType.LabelResource.Label)
        Next

        table.Add(waveNames)
    End Sub

    Private Shared Function ArrangeInCorrectOrder(ByVal waveItems As IEnumerable(Of MeasurementItem)) As List(Of MeasurementItem)
        Dim sortedWave As List(Of MeasurementItem) = New List(Of MeasurementItem)()

        For Each key In _waveColumnOrder
            ' If several inputs share a triple, only the first is used; inputs matching no column
            ' are dropped silently.
            Dim items As IEnumerable(Of MeasurementItem) = waveItems.Where(Function(item) item.IdentifierTriple.Equals(key)).[Select](Function(item) item)
            Dim myitem As MeasurementItem = MeasurementItem.Empty()
            If items.Count > 0 Then
                myitem = items.First()
            End If
            sortedWave.Add(myitem)
        Next
        Return sortedWave
    End Function
    Private Shared Sub AddHeaderUnitLine(ByVal table As CellCollection, ByVal waveItems As IEnumerable(Of MeasurementItem))
        ' The time column gets the unit "s"; each later cell follows the sorted column order.
        Dim waveUnit As List(Of Object) = New List(Of Object) From {"", "s"}

        For Each item In waveItems
            Dim text As String = ""
            If Not IsMeasurmentItemEmpty(item) Then
                text = GetUnitFromItem(item)
            End If
            waveUnit.Add(text)
        Next

        table.Add(waveUnit)
    End Sub

    Private Shared Function IsMeasurmentItemEmpty(ByVal item As MeasurementItem) As Boolean
        Dim emptyMeasurementItem As New MeasurementItemIdentifierTriple(ItemType.Empty(), SensorType.Empty(), DeviceType.Empty())
        ' Only the item type is compared, so an item with an empty item type counts as empty
        ' whatever its sensor or device.
        Return item.IdentifierTriple.ItemType.Equals(emptyMeasurementItem.ItemType)
    End Function


    Private Shared Function GetUnitFromItem(ByVal item As MeasurementItem) As String
        Dim value As ValueOfWave = DirectCast(item.Result, ValueOfWave)
        If _unitFormatDictionary.ContainsKey(value.Unit) Then
            ' The format text is joined to the symbol with no separator, e.g. "k" and "V" give
            ' "kV".
            Return _unitFormatDictionary(value.Unit).Item2 + value.Unit.Symbol
        Else
            Return value.Unit.Symbol
        End If
    End Function
    Private Shared Sub AddWaveEntries(ByVal table As CellCollection, ByVal waveItems As IEnumerable(Of MeasurementItem), ByVal waveStartTime As Double, ByVal sampleInterval As Double)
        Dim waves As List(Of Single()) = CollectWaveArrays(waveItems)

        ' The row count equals the longest wave, and shorter waves get blank cells past their end.
        Dim maximumSamples As Long = DetermineMaximumEntryCount(waves)

        Dim currentSampleTime As Double = waveStartTime
        Dim currentSampleIndex As Integer = 0

        ' If every wave is empty, no data rows are added and only the three header rows remain.
        For i = 0 To maximumSamples - 1
            ' The index is written as culture-formatted text, while the time stays a Double.
            Dim row As New List(Of Object) From {
            currentSampleIndex.ToString(CultureInfo.CurrentCulture),
            currentSampleTime
        }
            ' Time grows by repeated addition, e.g. start 0 and interval 0.5 give 0, 0.5, 1.0;
            ' with many samples, floating-point rounding can build up.
            currentSampleTime += sampleInterval

            For Each wave In waves
                ' Empty placeholder arrays, and indexes past a wave's end, produce blank cells.
                If Not wave.Length = 0 AndAlso currentSampleIndex <= wave.Count() - 1 Then
                    row.Add(wave(currentSampleIndex))
                Else
                    row.Add("")
                End If
            Next

            currentSampleIndex += 1
            table.Add(row)
        Next
    End Sub

    Private Shared Function CollectWaveArrays(ByVal waveItems As IEnumerable(Of MeasurementItem)) As List(Of Single())
        Dim waves As New List(Of Single())

        For Each item In waveItems
            If Not IsMeasurmentItemEmpty(item) Then
                AddWaveArray(waves, item)
            Else
                ' A zero-length array keeps the column position for a missing wave.
                waves.Add(New Single(-1) {})
            End If
        Next
        Return waves
    End Function


    Private Shared Sub AddWaveArray(ByVal waves As List(Of Single()), ByVal item As MeasurementItem)
        Dim value As ValueOfWave = DirectCast(item.Result, ValueOfWave)
        Dim wave As Single() = GetWaveArrayFromValueOfWave(value)

        ' Scaling makes a copy, so the wave array from AlteredWave is not changed.
        If _unitFormatDictionary.ContainsKey(value.Unit) Then
            Dim newWave As New List(Of Single)
            For Each element As Single In wave
                ' For example, factor 1000 turns a sample of 0.0025 into 2.5, and the product is
                ' narrowed back to Single.
                newWave.Add(CSng(element * _unitFormatDictionary(value.Unit).Item1))
            Next
            waves.Add(newWave.ToArray)
        Else
            waves.Add(wave)
        End If
    End Sub

    Private Shared Function GetWaveArrayFromValueOfWave(ByVal value As ValueOfWave) As Single()
        If value.Data Is Nothing Then
            ' A wave without data gives a zero-length array, so its column stays blank.
            Return New Single(-1) {}
        Else
            Return value.AlteredWave.Wave
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when the list holds no waves or only empty ones.
    ''' </summary>
    Private Shared Function DetermineMaximumEntryCount(ByVal waves As List(Of Single())) As Long
        Dim maximumSamples As Long = 0
        For Each wave In waves

            If (wave.Count() > maximumSamples) Then
                maximumSamples = wave.Count()
            End If
        Next
        Return maximumSamples
    End Function
End Class
End Namespace
