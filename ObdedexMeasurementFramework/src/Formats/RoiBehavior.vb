Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Interactivity
Imports GalaSoft.MvvmLight.Command
Imports Obdedex.MeasurementFramework.Formats.Rendering.ROI

Namespace Formats

    ''' <summary>
    ''' Lets the user mark a region of interest on a wave graph by dragging with the left mouse
    ''' button, or sets it by command (two points in device independent pixels); the region's values
    ''' are computed for the graph's measurement.
    ''' </summary>
    Public Class RoiBehavior
        Inherits Behavior(Of ScrollViewerViewModel)

        ''' <summary>
        ''' Nothing by default, and again after ClearRoi or when the region is set while the control
        ''' shows no measurement.
        ''' </summary>
        Public Shared ReadOnly RoiValuesProperty As DependencyProperty =
            DependencyProperty.Register(NameOf(RoiValues), GetType(RoiValues), GetType(RoiBehavior), New PropertyMetadata(Nothing))

        ''' <summary>
        ''' Press position held until the button is released; Nothing means no drag is under way, so
        ''' a release without a press seen here is ignored.
        ''' </summary>
        Private _dragStart As Point?

        ''' <summary>
        ''' The commands exist before the behavior is attached; SetRoi returns at once until then.
        ''' SetRoiCommand uses only the X of each point of a Tuple(Of Point, Point), and any other
        ''' parameter does nothing.
        ''' </summary>
        Public Sub New()
            SetRoiCommand = New RelayCommand(Of Object)(Sub(p)
                                                            Dim points = TryCast(p, Tuple(Of Point, Point))
                                                            If points IsNot Nothing Then SetRoi(points.Item1.X, points.Item2.X)
                                                        End Sub)
            ClearRoiCommand = New RelayCommand(Of Object)(Sub(p) ClearRoi())
        End Sub

        Public ReadOnly Property SetRoiCommand As ICommand
        Public ReadOnly Property ClearRoiCommand As ICommand

        ''' <summary>
        ''' Written only through their backing fields by SetRoi and ClearRoi; after ClearRoi both
        ''' times are 0 and IsRoiPortSet is False.
        ''' </summary>
        Public ReadOnly Property RoiStartTime As Double
        Public ReadOnly Property RoiEndTime As Double
        Public ReadOnly Property IsRoiPortSet As Boolean

        ''' <summary>
        ''' Called after the region changed.
        ''' </summary>
        Public Property ChangedCallback As Action

        Public Property RoiValues As RoiValues
            Get
                Return DirectCast(GetValue(RoiValuesProperty), RoiValues)
            End Get
            Private Set(value As RoiValues)
                SetValue(RoiValuesProperty, value)
            End Set
        End Property

        Protected Overrides Sub OnAttached()
            MyBase.OnAttached()
            AddHandler AssociatedObject.MouseLeftButtonDown, AddressOf OnMouseDown
            AddHandler AssociatedObject.MouseLeftButtonUp, AddressOf OnMouseUp
        End Sub

        Protected Overrides Sub OnDetaching()
            ' Handlers are removed before the base call, while AssociatedObject is still set.
            RemoveHandler AssociatedObject.MouseLeftButtonDown, AddressOf OnMouseDown
            RemoveHandler AssociatedObject.MouseLeftButtonUp, AddressOf OnMouseUp
            MyBase.OnDetaching()
        End Sub

        Private Sub OnMouseDown(sender As Object, e As MouseButtonEventArgs)
            _dragStart = e.GetPosition(AssociatedObject)
        End Sub

        Private Sub OnMouseUp(sender As Object, e As MouseButtonEventArgs)
            If _dragStart Is Nothing Then Return
            Dim startX = _dragStart.Value.X
            ' Cleared before the distance check, so each press gives at most one region.
            _dragStart = Nothing
            Dim endX = e.GetPosition(AssociatedObject).X
            ' A click, or a drag that moves only vertically, does not get past this check and
            ' leaves the current region as it was.
            If Math.Abs(endX - startX) > SystemParameters.MinimumHorizontalDragDistance Then SetRoi(startX, endX)
        End Sub

        ''' <summary>
        ''' Sets the region between two x positions (either order) of the graph.
        ''' </summary>
        Private Sub SetRoi(x1 As Double, x2 As Double)
            If AssociatedObject Is Nothing Then Return
            ' The conversion uses the control's current view port and ActualWidth, so the same
            ' pixel gives another time after a zoom.
            Dim t1 = AssociatedObject.ConvertDeviceIndependentPixelToTime(x1)
            Dim t2 = AssociatedObject.ConvertDeviceIndependentPixelToTime(x2)
            ' Min and Max let the drag run right to left as well as left to right.
            _RoiStartTime = Math.Min(t1, t2)
            _RoiEndTime = Math.Max(t1, t2)
            _IsRoiPortSet = True
            ' The control redraws the band when its Roi is set.
            AssociatedObject.Roi = Tuple.Create(_RoiStartTime, _RoiEndTime)
            Dim measurement = AssociatedObject.CurrentMeasurement
            ' Without a measurement the region is still set, but its values are Nothing.
            RoiValues = If(measurement Is Nothing, Nothing, RoiValuesCalculator.Calculate(measurement.MeasurementItemCollection, _RoiStartTime, _RoiEndTime))
            ChangedCallback?.Invoke()
        End Sub

        Private Sub ClearRoi()
            _RoiStartTime = 0
            _RoiEndTime = 0
            _IsRoiPortSet = False
            RoiValues = Nothing
            ' Clearing also works while detached; only the control's band is then not touched.
            If AssociatedObject IsNot Nothing Then AssociatedObject.Roi = Nothing
            ChangedCallback?.Invoke()
        End Sub

    End Class

    ''' <summary>
    ''' Zooms the time axis of a wave graph with the mouse wheel.
    ''' </summary>
    Public Class ScrollViewerViewModellZoomBehaviour
        Inherits Behavior(Of ScrollViewerViewModel)

        Protected Overrides Sub OnAttached()
            MyBase.OnAttached()
            AddHandler AssociatedObject.PreviewMouseWheel, AddressOf OnMouseWheel
        End Sub

        Protected Overrides Sub OnDetaching()
            RemoveHandler AssociatedObject.PreviewMouseWheel, AddressOf OnMouseWheel
            MyBase.OnDetaching()
        End Sub

        Private Sub OnMouseWheel(sender As Object, e As MouseWheelEventArgs)
            ' Values are left as they are (factor 1.0); with a time range of 0 to 10 s, wheeling
            ' up gives about 0.45 to 9.55 s, and wheeling down gives -0.5 to 10.5 s.
            AssociatedObject.GraphTransforms.ZoomCentered(1.0, If(e.Delta > 0, 1.1, 1 / 1.1))
            ' Marking the preview event handled keeps the wheel from also scrolling an enclosing
            ' control.
            e.Handled = True
        End Sub

    End Class

End Namespace
