''' <summary>
''' Carries the width and height change of a resized window; ExcelWindow fills both with point
''' differences scaled to pixels, positive when the window grew and negative when it shrank.
''' </summary>
Public Class ExcelWindowSizeChangedEventArgs
    Inherits EventArgs

    Private ReadOnly _widthDelta As Double

    Public ReadOnly Property WidthDelta As Double
        Get
            Return _widthDelta
        End Get
    End Property

    Private ReadOnly _heightDelta As Double

    Public ReadOnly Property HeightDelta As Double
        Get
            Return _heightDelta
        End Get
    End Property

    Public Sub New(ByVal widthDelta As Double, ByVal heightDelta As Double)
        _widthDelta = widthDelta
        _heightDelta = heightDelta
    End Sub
End Class
