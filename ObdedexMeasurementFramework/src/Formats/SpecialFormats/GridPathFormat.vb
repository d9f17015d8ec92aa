Imports System.Windows.Media

Namespace Formats.SpecialFormats

    ''' <summary>
    ''' How grid lines are drawn.
    ''' </summary>
    Public Class GridPathFormat

        Public Property StrokeColor As Brush = Brushes.LightGray
        Public Property StrokeThickness As Double = 0.5

        ''' <summary>
        ''' A new Pen on each call, so changing StrokeColor or StrokeThickness takes effect on the
        ''' next render.
        ''' </summary>
        Friend Function CreatePen() As Pen
            Return New Pen(StrokeColor, StrokeThickness)
        End Function

    End Class

End Namespace
