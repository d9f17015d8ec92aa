Imports System.Collections.Specialized
Imports System.Globalization
Imports Obdedex.MeasurementFramework.Formats.Rendering
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Formats

    ''' <summary>
    ''' The items of a measurement that the formats draw, kept in step with the items, and the grid,
    ''' shown on a target control. Waves of one unit share a scale: the highest magnitude among them
    ''' is full scale. The view port is the target's.
    ''' </summary>
    Public Class FormattedMeasurementItemCollectionForGraphRepresentation
        Implements IDisposable

        Private ReadOnly _formats As FormatCollection
        Private ReadOnly _measurementItems As MeasurementItemCollection
        Private ReadOnly _target As ScrollViewerViewModel

        ''' <summary>
        ''' Builds the items first and only then subscribes to item changes and registers as the
        ''' target's render source, so the target never sees a half-built collection; with no
        ''' target, nothing is drawn and no render is requested.
        ''' </summary>
        Public Sub New(formats As FormatCollection, items As MeasurementItemCollection, culture As CultureInfo, target As ScrollViewerViewModel, grid As ObservableCollectionOfGraphRenderable)
            _formats = formats
            _measurementItems = items
            _target = target
            Me.Grid = grid
            ' Shares the target's view port so readouts and drawing use the same mapping; without
            ' a target a new view port is used, whose Y range is 0 to FullScale.
            GlobalViewPortData = If(target?.ViewPort, New ViewPortData())
            Rebuild()
            AddHandler _measurementItems.CollectionChanged, AddressOf OnItemsChanged
            If _target IsNot Nothing Then _target.RenderSource = Me
        End Sub

        ''' <summary>
        ''' The drawn measurement items (FormattedMeasurementItemForGraphRepresentation).
        ''' </summary>
        Public ReadOnly Property Items As New ObservableCollectionOfGraphRenderable()
        Public ReadOnly Property Grid As ObservableCollectionOfGraphRenderable
        Public ReadOnly Property GlobalViewPortData As ViewPortData

        ''' <summary>
        ''' Any change to the measurement items rebuilds every formatted item, so per-unit scales
        ''' are recomputed and interval bands return to their format's DefaultVisibility.
        ''' </summary>
        Private Sub OnItemsChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            Rebuild()
            RequestRender()
        End Sub

        Private Sub OnVisibilityChanged(sender As Object, e As EventArgs)
            RequestRender()
        End Sub

        ''' <summary>
        ''' Posts the render to the target's dispatcher instead of calling it, so it runs later on
        ''' the target's thread whatever thread raised the change.
        ''' </summary>
        Private Sub RequestRender()
            If _target IsNot Nothing Then _target.Dispatcher.BeginInvoke(New Action(AddressOf _target.BeginRender))
        End Sub

        ''' <summary>
        ''' Runs under Items.SyncRoot so readers such as Waves see either the old items or the
        ''' complete new set; old handlers are removed first so discarded items can no longer
        ''' trigger renders.
        ''' </summary>
        Private Sub Rebuild()
            SyncLock Items.SyncRoot
                For Each old In Items
                    RemoveHandler old.VisibilityChanged, AddressOf OnVisibilityChanged
                Next
                Items.Clear()
                ' Items whose format lookup gives Nothing are dropped and are neither drawn nor
                ' read out.
                Dim formatted = _measurementItems.Select(Function(i) New FormattedMeasurementItemForGraphRepresentation(i, _formats.GetFormat(i))) _
                                                  .Where(Function(f) f.Format IsNot Nothing).ToList()
                ' Waves of one unit share one scale, the highest absolute sample of the waves as
                ' shown (the altered wave where there is one): peaks of 80 and -120 give 120 for
                ' both, so 120 is drawn at FullScale.
                For Each sameUnit In formatted.Where(Function(f) TypeOf f.Item.Result Is ValueOfWave).GroupBy(Function(f) DirectCast(f.Item.Result, ValueOfWave).Unit)
                    Dim scale = sameUnit.Select(Function(f) f.ShownWave()).Where(Function(d) d IsNot Nothing AndAlso d.Wave.Length > 0) _
                                        .Select(Function(d) d.Wave.Max(Function(s) Math.Abs(s))).DefaultIfEmpty(0).Max()
                    For Each f In sameUnit
                        ' When every wave of the unit is empty, the scale stays 0 and 1.0 is used
                        ' instead.
                        f.Scale = If(scale > 0, scale, 1.0)
                    Next
                Next
                For Each f In formatted
                    AddHandler f.VisibilityChanged, AddressOf OnVisibilityChanged
                Next
                Items.AddRange(formatted)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Returns a copy taken under the lock, so callers can iterate while Rebuild replaces the
        ''' items.
        ''' </summary>
        Private Function Waves() As List(Of FormattedMeasurementItemForGraphRepresentation)
            SyncLock Items.SyncRoot
                Return Items.OfType(Of FormattedMeasurementItemForGraphRepresentation)().Where(Function(f) TypeOf f.Item.Result Is ValueOfWave).ToList()
            End SyncLock
        End Function

        ''' <summary>
        ''' Each wave's value at the time, under the wave's identifier; waves that do not reach the
        ''' time are left out.
        ''' </summary>
        Public Function GetValuesByTime(time As Double) As MeasurementItemCollection
            Dim result As New MeasurementItemCollection()
            For Each f In Waves()
                Dim value = f.GetValueAt(time)
                If value Is Nothing Then Continue For
                Dim wave = DirectCast(f.Item.Result, ValueOfWave)
                ' The value keeps the wave's significant digits, unit, device and identifier, so
                ' it formats like the wave.
                result.Add(New MeasurementItem(New ValueOfDouble(value.Value, wave.SignificantDigits, wave.Unit), f.Item.MeasurementDevice, f.Item.IdentifierTriple))
            Next
            Return result
        End Function

        ''' <summary>
        ''' The value at the height y (device independent pixels from the top of the target) on the
        ''' scale of each unit of the waves shown, one item per unit.
        ''' </summary>
        Public Function GetValuesByMouseYDip(y As Double, components As MeasurementItemComonents) As Collection(Of MeasurementItem)
            Dim result As New Collection(Of MeasurementItem)
            ' A height of 0 makes YToNormalizedValue return YMin.
            Dim height = If(_target Is Nothing, 0.0, _target.ActualHeight)
            Dim normalized = GlobalViewPortData.YToNormalizedValue(y, height)
            For Each sameUnit In Waves().GroupBy(Function(f) DirectCast(f.Item.Result, ValueOfWave).Unit)
                Dim first = sameUnit.First()
                Dim wave = DirectCast(first.Item.Result, ValueOfWave)
                ' Reverses the wave's normalization: with Scale 120, a normalized value of half of
                ' FullScale gives 60; the first wave's scale is used because Rebuild gave all
                ' waves of the unit the same scale.
                Dim value = normalized / ViewPortData.FullScale * first.Scale
                result.Add(New MeasurementItem(New ValueOfDouble(value, wave.SignificantDigits, wave.Unit), first.Item.MeasurementDevice, first.Item.IdentifierTriple))
            Next
            Return result
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            RemoveHandler _measurementItems.CollectionChanged, AddressOf OnItemsChanged
            ' Clears the render source only if it is still this instance, so a newer collection
            ' that has since taken the target keeps it.
            If _target IsNot Nothing AndAlso _target.RenderSource Is Me Then _target.RenderSource = Nothing
            SyncLock Items.SyncRoot
                For Each old In Items
                    RemoveHandler old.VisibilityChanged, AddressOf OnVisibilityChanged
                Next
                Items.Clear()
            End SyncLock
        End Sub

    End Class

End Namespace
