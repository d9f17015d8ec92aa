Imports Obdedex.MeasurementFramework.Formats.Rendering

Namespace Formats

    ''' <summary>
    ''' Turns positions in device independent pixels into graph coordinates of a view port.
    ''' </summary>
    Public Class DipNormalizer

        Private ReadOnly _viewPort As ViewPortData

        Public Sub New(viewPort As ViewPortData)
            _viewPort = viewPort
        End Sub

        ''' <summary>
        ''' The time shown at x on an area of the given width.
        ''' </summary>
        Public Function GetTimePoint(x As Double, actualWidth As Double) As Double
            Return _viewPort.XToTime(x, actualWidth)
        End Function

    End Class

End Namespace
