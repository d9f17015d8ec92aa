Imports System.Windows
Imports System.Windows.Media

Namespace Formats
    ''' <summary>
    ''' How a wave is drawn: the brush of its line.
    ''' </summary>
    Public Class FormatForValueOfWave
        Inherits Format

        Public Property StrokeColor As Brush

        Public Overrides ReadOnly Property SupportsStringRepresentation As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    ''' <summary>
    ''' How a time interval is drawn over the waves: fill, outline and whether it shows at first.
    ''' </summary>
    Public Class FormatForValueOfTimeInterval
        Inherits Format

        Public Property FillColor As Brush
        Public Property StrokeColor As Brush
        Public Property StrokeThickness As Double = 1.0
        Public Property DefaultVisibility As Visibility = Visibility.Visible

        Public Overrides ReadOnly Property SupportsStringRepresentation As Boolean
            Get
                Return False
            End Get
        End Property
    End Class
End Namespace
