Imports System.Windows

Namespace Formats.Rendering

    ''' <summary>
    ''' The part of the graph that is shown: times XMin to XMax (seconds) and normalized values YMin
    ''' to YMax, where each wave's highest magnitude (per unit) is FullScale.
    ''' </summary>
    Public Class ViewPortData

        Public Const FullScale As Double = 1000000000.0

        Public ReadOnly Property XMin As Double
        Public ReadOnly Property XMax As Double
        Public ReadOnly Property YMin As Double
        Public ReadOnly Property YMax As Double = FullScale

        Public Event Changed As EventHandler

        Public Sub SetViewPort(xMin As Double, xMax As Double, yMin As Double, yMax As Double)
            _XMin = xMin
            _XMax = xMax
            _YMin = yMin
            _YMax = yMax
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' The point (device independent pixels) of a time and a normalized value on an area of
        ''' the given size.
        ''' </summary>
        Public Function ToPoint(time As Double, normalizedValue As Double, size As Size) As Point
            Return New Point(TimeToX(time, size.Width), (YMax - normalizedValue) / (YMax - YMin) * size.Height)
        End Function

        Public Function TimeToX(time As Double, width As Double) As Double
            If XMax = XMin Then Return 0
            Return (time - XMin) / (XMax - XMin) * width
        End Function

        Public Function XToTime(x As Double, width As Double) As Double
            If width = 0 Then Return XMin
            Return XMin + x / width * (XMax - XMin)
        End Function

        Public Function YToNormalizedValue(y As Double, height As Double) As Double
            If height = 0 Then Return YMin
            Return YMax - y / height * (YMax - YMin)
        End Function

    End Class

End Namespace
