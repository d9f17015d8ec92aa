Imports System.Windows
Imports System.Windows.Media
Imports Obdedex.MeasurementFramework.Formats.SpecialFormats
Imports Obdedex.MeasurementFramework.Units

Namespace Formats.Rendering

    ''' <summary>
    ''' Grid lines drawn over the view port they are given.
    ''' </summary>
    Public MustInherit Class WaveGridLinesBase
        Implements IGraphRenderable

        ''' <summary>
        ''' The loops run i from 1 to LineCount - 1, so nine inner lines are drawn and the edges at
        ''' 0 and the full size are left out; a width of 500 gives lines at x = 50, 100, ... 450.
        ''' </summary>
        Protected Const LineCount As Integer = 10

        ''' <summary>
        ''' The stored view port is separate from the one passed to Render; the zero line reads the
        ''' passed one, and the vertical and horizontal lines use neither.
        ''' </summary>
        Protected Sub New(format As GridPathFormat, viewPort As ViewPortData)
            Me.Format = format
            Me.ViewPort = viewPort
        End Sub

        Public ReadOnly Property Format As GridPathFormat
        Public ReadOnly Property ViewPort As ViewPortData
        ''' <summary>
        ''' Starts Visible, so a new grid line object is drawn until it is hidden.
        ''' </summary>
        Private _visibility As Visibility = Visibility.Visible

        Public Event VisibilityChanged As EventHandler Implements IGraphRenderable.VisibilityChanged

        Public Property Visibility As Visibility Implements IGraphRenderable.Visibility
            Get
                Return _visibility
            End Get
            Set(value As Visibility)
                ' Setting the current value again raises no event, so listeners only hear of real
                ' changes.
                If value = _visibility Then Return
                _visibility = value
                RaiseEvent VisibilityChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public MustOverride Sub Render(context As DrawingContext, viewPort As ViewPortData, size As Size) Implements IGraphRenderable.Render

    End Class

    ''' <summary>
    ''' Vertical lines at even steps of the shown time range.
    ''' </summary>
    Public Class WaveGridVerticalLines
        Inherits WaveGridLinesBase

        Public Sub New(format As GridPathFormat, viewPort As ViewPortData)
            MyBase.New(format, viewPort)
        End Sub

        Public Overrides Sub Render(context As DrawingContext, viewPort As ViewPortData, size As Size)
            ' A pen is made on every render from the format's current stroke, so a changed format
            ' shows on the next redraw.
            Dim pen = Format.CreatePen()
            For i = 1 To LineCount - 1
                ' Positions depend only on the control's width, not on the shown time range, so
                ' the lines stay fixed on screen while the time axis zooms.
                Dim x = size.Width * i / LineCount
                context.DrawLine(pen, New Point(x, 0), New Point(x, size.Height))
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Horizontal lines at even steps of the value range, the scale of the waves in the given unit.
    ''' </summary>
    Public Class WaveGridHorizontalLines
        Inherits WaveGridLinesBase

        Public Sub New(format As GridPathFormat, viewPort As ViewPortData, unit As AtomUnit)
            MyBase.New(format, viewPort)
            Me.Unit = unit
        End Sub

        Public ReadOnly Property Unit As AtomUnit

        Public Overrides Sub Render(context As DrawingContext, viewPort As ViewPortData, size As Size)
            Dim pen = Format.CreatePen()
            For i = 1 To LineCount - 1
                ' Measured from the top; a height of 200 gives lines at y = 20, 40, ... 180.
                Dim y = size.Height * i / LineCount
                context.DrawLine(pen, New Point(0, y), New Point(size.Width, y))
            Next
        End Sub

    End Class

    ''' <summary>
    ''' The line of value zero.
    ''' </summary>
    Public Class WaveGridZeroLine
        Inherits WaveGridLinesBase

        Public Sub New(format As GridPathFormat, viewPort As ViewPortData)
            MyBase.New(format, viewPort)
        End Sub

        Public Overrides Sub Render(context As DrawingContext, viewPort As ViewPortData, size As Size)
            ' Only the Y of the mapped point (time XMin, value 0) is used; if zero lies outside
            ' the value range, y falls off the control and the clip the graph control pushes
            ' before rendering hides the line.
            Dim y = viewPort.ToPoint(viewPort.XMin, 0, size).Y
            context.DrawLine(Format.CreatePen(), New Point(0, y), New Point(size.Width, y))
        End Sub

    End Class

End Namespace
