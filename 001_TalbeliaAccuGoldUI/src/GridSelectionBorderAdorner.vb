' Draws a selection frame around a rectangle on top of an element, with a small square Thumb at
' the bottom-right corner. OnRender strokes a 2-pixel outline that stops short of that corner, and
' the thumb, arranged directly at the rectangle's bottom-right, covers the gap. Setting Rect moves
' the thumb and requests a redraw, so the frame follows the new rectangle.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Media

Public Class GridSelectionBorderAdorner
    Inherits Adorner

    Private Const ThumbSize As Integer = 6

    Private _rect As Rect

    Private ReadOnly _thumb As Thumb
    ''' <summary>
    ''' Holds the thumb as this adorner's visual child; VisualChildrenCount and GetVisualChild
    ''' expose it so WPF renders and hit-tests it.
    ''' </summary>
    Private ReadOnly _visualChildren As VisualCollection
    Private ReadOnly _borderColor As Color = CType(ColorConverter.ConvertFromString("#FFE9B949"), Color)

    Protected Overrides ReadOnly Property VisualChildrenCount() As Integer
        Get
            Return _visualChildren.Count
        End Get
    End Property

    Public Property Rect() As Rect
        Get
            Return _rect
        End Get

        Set(value As Rect)
            _rect = value
            UpdateThumbPos(_rect)
        End Set
    End Property

    Public Sub New(adornedElement As UIElement, rect As Rect)
        MyBase.New(adornedElement)

        _rect = rect
        _visualChildren = New VisualCollection(Me)

        ' The thumb's template is a single Border filled with the frame colour, with a 1-pixel
        ' white edge on its top and left sides only.
        Dim factory As New FrameworkElementFactory(GetType(Border))
        factory.SetValue(Border.BackgroundProperty, New SolidColorBrush(_borderColor))
factory.SetValue(System.Windows.Controls.Border.BorderBrushProperty, System.Windows.Media.Brushes.White)
        factory.SetValue(Border.BorderThicknessProperty, New Thickness(1, 1, 0, 0))

        _thumb = New Thumb With {
            .Cursor = Cursor,
            .Background = New SolidColorBrush(_borderColor),
            .Height = ThumbSize,
            .Width = ThumbSize,
            .Template = New ControlTemplate(GetType(Thumb)) With {
                .VisualTree = factory
            }
        }

        _visualChildren.Add(_thumb)

        UpdateThumbPos(rect)
    End Sub

    Private Sub UpdateThumbPos(rect As Rect)
        If _thumb IsNot Nothing Then
            ' The 6-pixel thumb starts 4 pixels up and left of the corner. For a rect from (10,10)
            ' to (110,60), it covers (106,56) to (112,62), over the open corner of the outline.
            Dim thumbPoint = rect.BottomRight
thumbPoint.Offset(-4, -4)
            _thumb.Arrange(New Rect(thumbPoint, New Size(ThumbSize, ThumbSize)))

            InvalidateVisual()
        End If
    End Sub

    Protected Overrides Function GetVisualChild(index As Integer) As Visual
        Return _visualChildren(index)
    End Function

    Protected Overrides Sub OnRender(drawingContext As DrawingContext)
        MyBase.OnRender(drawingContext)
AddOuterBorder(drawingContext)
End Sub

''' <summary>
''' Strokes a 1-pixel white line along the same open path as the outer border, on a rect shortened
''' by 3 pixels in each non-zero dimension; a zero width or height stays zero.
''' </summary>
Private Sub AddInnerWhiteBorder(drawingContext As DrawingContext)
Dim interiorBrush As New SolidColorBrush(Colors.White)
Dim innerPen As New Pen(interiorBrush, 1.0)
innerPen.Freeze()
Dim offset = innerPen.Thickness / 2
Dim targetRect = _rect
If targetRect.Width <> 0.0 Then
targetRect.Width -= 3.0
End If
If targetRect.Height <> 0.0 Then
targetRect.Height -= 3.0
End If
Dim startPoint = targetRect.BottomRight
startPoint.Offset(0.0, -1.0)
Dim endPoint = targetRect.BottomRight
endPoint.Offset(-1.0, 0.0)
Dim guidelines = CreateGuidelines(targetRect, startPoint, endPoint, offset)
Dim geometry = CreateGeometry(targetRect, startPoint, endPoint)
drawingContext.PushGuidelineSet(guidelines)
drawingContext.DrawGeometry(Nothing, innerPen, geometry)
drawingContext.[Pop]()
End Sub

Private Sub AddOuterBorder(drawingContext As DrawingContext)
Dim borderBrush As New SolidColorBrush(_borderColor)
Dim outerPen As New Pen(borderBrush, 2.0)
outerPen.Freeze()
Dim offset = outerPen.Thickness / 2
Dim targetRect = _rect
' Shifts the frame 1 pixel up and left. With rect (10,10)-(110,60), the path starts at (109,56),
' runs up the right edge, across the top and down the left, and ends at (106,59), leaving the
' corner open.
targetRect.Offset(-1.0, -1.0)
Dim startPoint = targetRect.BottomRight
startPoint.Offset(0.0, -3.0)
Dim endPoint = targetRect.BottomRight
endPoint.Offset(-3.0, 0.0)
Dim guidelines = CreateGuidelines(targetRect, startPoint, endPoint, offset)
Dim geometry = CreateGeometry(targetRect, startPoint, endPoint)
drawingContext.PushGuidelineSet(guidelines)
drawingContext.DrawGeometry(Nothing, outerPen, geometry)
drawingContext.[Pop]()
End Sub

''' <summary>
''' Adds snapping lines at each edge and at the path's two end coordinates, shifted by half the pen
''' width, so the stroke lands on whole device pixels.
''' </summary>
Private Shared Function CreateGuidelines(borderRect As Rect, startPoint As Point, endPoint As Point, penWidth As Double) As GuidelineSet
Dim guidelines = New GuidelineSet()
guidelines.GuidelinesX.Add(borderRect.Left + penWidth)
guidelines.GuidelinesX.Add(borderRect.Right + penWidth)
guidelines.GuidelinesY.Add(borderRect.Top + penWidth)
guidelines.GuidelinesY.Add(borderRect.Bottom + penWidth)
guidelines.GuidelinesY.Add(startPoint.Y + penWidth)
guidelines.GuidelinesX.Add(endPoint.X + penWidth)
Return guidelines
End Function

Private Shared Function CreateGeometry(borderRect As Rect, startPoint As Point, endPoint As Point) As StreamGeometry
Dim geom = New StreamGeometry()

Using context = geom.Open()
' The figure stays open, so no segment closes the bottom-right corner, and the callers pass no
' brush, so only the stroke shows.
context.BeginFigure(startPoint, True, False)
context.LineTo(borderRect.TopRight, True, False)
context.LineTo(borderRect.TopLeft, True, False)
context.LineTo(borderRect.BottomLeft, True, False)
context.LineTo(endPoint, True, False)
End Using

geom.Freeze()
Return geom
End Function
End Class
