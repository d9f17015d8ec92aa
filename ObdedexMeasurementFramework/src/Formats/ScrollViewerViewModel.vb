Imports System.Windows
Imports System.Windows.Media
Imports Obdedex.MeasurementFramework.Formats.Rendering
Imports Obdedex.MeasurementFramework.Measurement

Namespace Formats

    ''' <summary>
    ''' The control the wave graph is drawn on: it draws the grid and the items of its render source
    ''' within its view port, and the region of interest where one is set.
    ''' </summary>
    Public Class ScrollViewerViewModel
        Inherits FrameworkElement
        Implements IDisposable

        Public Shared ReadOnly CurrentMeasurementProperty As DependencyProperty =
            DependencyProperty.Register(NameOf(CurrentMeasurement), GetType(SingleMeasurement), GetType(ScrollViewerViewModel), New FrameworkPropertyMetadata(Nothing))

        Private ReadOnly _roiBrush As Brush = New SolidColorBrush(Color.FromArgb(40, 0, 90, 200))
        Private _renderSource As FormattedMeasurementItemCollectionForGraphRepresentation
        Private _roi As Tuple(Of Double, Double)

        Public Sub New()
            GraphTransforms = New GraphTransforms(ViewPort)
            AddHandler ViewPort.Changed, AddressOf OnViewPortChanged
        End Sub

        Public ReadOnly Property ViewPort As New ViewPortData()
        Public ReadOnly Property GraphTransforms As GraphTransforms

        ''' <summary>
        ''' The measurement whose waves are shown.
        ''' </summary>
        Public Property CurrentMeasurement As SingleMeasurement
            Get
                Return DirectCast(GetValue(CurrentMeasurementProperty), SingleMeasurement)
            End Get
            Set(value As SingleMeasurement)
                SetValue(CurrentMeasurementProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' What is drawn; set by the collection when it is made for this control.
        ''' </summary>
        Public Property RenderSource As FormattedMeasurementItemCollectionForGraphRepresentation
            Get
                Return _renderSource
            End Get
            Set(value As FormattedMeasurementItemCollectionForGraphRepresentation)
                _renderSource = value
                InvalidateVisual()
            End Set
        End Property

        ''' <summary>
        ''' The region of interest (start and end time) drawn as a band, or Nothing.
        ''' </summary>
        Public Property Roi As Tuple(Of Double, Double)
            Get
                Return _roi
            End Get
            Set(value As Tuple(Of Double, Double))
                _roi = value
                InvalidateVisual()
            End Set
        End Property

        Public Sub BeginRender()
            InvalidateVisual()
        End Sub

        Public Function ConvertTimeToDeviceIndependentPixel(time As Double) As Double
            Return ViewPort.TimeToX(time, ActualWidth)
        End Function

        Public Function ConvertDeviceIndependentPixelToTime(x As Double) As Double
            Return ViewPort.XToTime(x, ActualWidth)
        End Function

        Protected Overrides Function MeasureOverride(availableSize As Size) As Size
            Return New Size(If(Double.IsInfinity(availableSize.Width), 0, availableSize.Width), If(Double.IsInfinity(availableSize.Height), 0, availableSize.Height))
        End Function

        Protected Overrides Sub OnRender(context As DrawingContext)
            Dim size As New Size(ActualWidth, ActualHeight)
            ' A transparent background makes the whole area take mouse input.
            context.DrawRectangle(Brushes.Transparent, Nothing, New Rect(size))
            Dim source = _renderSource
            If source IsNot Nothing Then
                context.PushClip(New RectangleGeometry(New Rect(size)))
                For Each part In {source.Grid, source.Items}
                    If part Is Nothing Then Continue For
                    SyncLock part.SyncRoot
                        For Each renderable In part.Where(Function(r) r.Visibility = Visibility.Visible)
                            renderable.Render(context, ViewPort, size)
                        Next
                    End SyncLock
                Next
                context.Pop()
            End If
            If _roi IsNot Nothing Then
                Dim left = ConvertTimeToDeviceIndependentPixel(_roi.Item1)
                Dim right = ConvertTimeToDeviceIndependentPixel(_roi.Item2)
                context.DrawRectangle(_roiBrush, Nothing, New Rect(New Point(Math.Min(left, right), 0), New Point(Math.Max(left, right), size.Height)))
            End If
        End Sub

        Private Sub OnViewPortChanged(sender As Object, e As EventArgs)
            InvalidateVisual()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            RemoveHandler ViewPort.Changed, AddressOf OnViewPortChanged
            _renderSource = Nothing
        End Sub

    End Class

    ''' <summary>
    ''' Changes the view port of a graph.
    ''' </summary>
    Public Class GraphTransforms

        Private ReadOnly _viewPort As ViewPortData

        Public Sub New(viewPort As ViewPortData)
            _viewPort = viewPort
        End Sub

        Public Sub SetViewPort(xMin As Double, xMax As Double, yMin As Double, yMax As Double)
            _viewPort.SetViewPort(xMin, xMax, yMin, yMax)
        End Sub

        ''' <summary>
        ''' Zooms about the middle of the view port: a factor above 1 shows less (zooms in), below
        ''' 1 more. The first factor applies to the values, the second to the time.
        ''' </summary>
        Public Sub ZoomCentered(valueFactor As Double, timeFactor As Double)
            Dim v = _viewPort
            Dim xCenter = (v.XMin + v.XMax) / 2
            Dim xHalf = (v.XMax - v.XMin) / 2 / timeFactor
            Dim yCenter = (v.YMin + v.YMax) / 2
            Dim yHalf = (v.YMax - v.YMin) / 2 / valueFactor
            v.SetViewPort(xCenter - xHalf, xCenter + xHalf, yCenter - yHalf, yCenter + yHalf)
        End Sub

    End Class

End Namespace
