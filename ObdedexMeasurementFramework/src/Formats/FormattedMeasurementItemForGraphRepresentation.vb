Imports System.Windows
Imports System.Windows.Media
Imports Obdedex.MeasurementFramework.Formats.Rendering
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values

Namespace Formats

    ''' <summary>
    ''' Which parts of a measurement item a cursor readout shows.
    ''' </summary>
    <Flags>
    Public Enum MeasurementItemComonents
        ItemType = 1
        Sensor = 2
        Value = 4
    End Enum

    ''' <summary>
    ''' A measurement item drawn in the graph with its format: a wave as a line (scaled so that
    ''' Scale is full scale), a time interval as a band.
    ''' </summary>
    Public Class FormattedMeasurementItemForGraphRepresentation
        Implements IGraphRenderable

        Public Sub New(item As MeasurementItem, format As Format)
            Me.Item = item
            Me.Format = format
            Dim intervalFormat = TryCast(format, FormatForValueOfTimeInterval)
            If intervalFormat IsNot Nothing Then Visibility = intervalFormat.DefaultVisibility
        End Sub

        Public ReadOnly Property Item As MeasurementItem
        Public ReadOnly Property Format As Format
        Private _visibility As Visibility = Visibility.Visible

        Public Event VisibilityChanged As EventHandler Implements IGraphRenderable.VisibilityChanged

        Public Property Visibility As Visibility Implements IGraphRenderable.Visibility
            Get
                Return _visibility
            End Get
            Set(value As Visibility)
                If value = _visibility Then Return
                _visibility = value
                RaiseEvent VisibilityChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' The magnitude drawn at full scale (the highest of the waves of this unit).
        ''' </summary>
        Public Property Scale As Double = 1.0

        Public Sub Render(context As DrawingContext, viewPort As ViewPortData, size As Size) Implements IGraphRenderable.Render
            Dim shown = ShownWave()
            If shown IsNot Nothing AndAlso shown.Wave.Length > 1 Then
                Dim waveFormat = TryCast(Format, FormatForValueOfWave)
                Dim geometry As New StreamGeometry()
                Using ctx = geometry.Open()
                    ctx.BeginFigure(viewPort.ToPoint(shown.StartTime, Normalize(shown.Wave(0)), size), False, False)
                    For i = 1 To shown.Wave.Length - 1
                        ctx.LineTo(viewPort.ToPoint(shown.StartTime + i * shown.SampleInterval, Normalize(shown.Wave(i)), size), True, False)
                    Next
                End Using
                context.DrawGeometry(Nothing, New Pen(If(waveFormat?.StrokeColor, Brushes.Black), 1.0), geometry)
                Return
            End If

            Dim interval = TryCast(Item.Result, ValueOfTimeInterval)
            Dim intervalFormat = TryCast(Format, FormatForValueOfTimeInterval)
            If interval IsNot Nothing AndAlso interval.Data IsNot Nothing AndAlso intervalFormat IsNot Nothing Then
                Dim left = Math.Max(0, viewPort.TimeToX(interval.Data.StartTime, size.Width))
                Dim right = Math.Min(size.Width, viewPort.TimeToX(interval.Data.EndTime, size.Width))
                If right > left Then
                    Dim pen = If(intervalFormat.StrokeColor Is Nothing, Nothing, New Pen(intervalFormat.StrokeColor, intervalFormat.StrokeThickness))
                    context.DrawRectangle(intervalFormat.FillColor, pen, New Rect(left, 0, right - left, size.Height))
                End If
            End If
        End Sub

        ''' <summary>
        ''' The wave's value at the time (the nearest sample), or Nothing outside the wave.
        ''' </summary>
        Public Function GetValueAt(time As Double) As Double?
            Dim shown = ShownWave()
            If shown Is Nothing OrElse shown.SampleInterval <= 0 Then Return Nothing
            Dim index = CInt(Math.Round((time - shown.StartTime) / shown.SampleInterval))
            If index < 0 OrElse index >= shown.Wave.Length Then Return Nothing
            Return shown.Wave(index)
        End Function

        ''' <summary>
        ''' The wave as shown (the altered wave, e.g. bandwidth filtered, where there is one), or
        ''' Nothing for an item that holds no wave.
        ''' </summary>
        Public Function ShownWave() As WaveData
            Dim wave = TryCast(Item.Result, ValueOfWave)
            If wave Is Nothing Then Return Nothing
            If wave.AlteredWave IsNot Nothing AndAlso wave.AlteredWave.Wave IsNot Nothing Then
                Return New WaveData(wave.AlteredWave.Wave, wave.AlteredWave.StartTime, wave.AlteredWave.SampleInterval)
            End If
            If wave.Data Is Nothing OrElse wave.Data.Wave Is Nothing Then Return Nothing
            Return wave.Data
        End Function

        Private Function Normalize(value As Double) As Double
            If Scale = 0 Then Return 0
            Return value / Scale * ViewPortData.FullScale
        End Function

    End Class

End Namespace
