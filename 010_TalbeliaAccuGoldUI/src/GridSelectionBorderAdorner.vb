' Draws a selection frame for a rectangle on top of the adorned element, with a black outer
' stroke, a white inner stroke and a small square thumb at the bottom-right corner. Each stroke is
' an open path that stops short of the bottom-right corner, which leaves a gap where the thumb
' sits. The constructor builds the thumb and places it, and setting Rect moves the thumb and
' requests a redraw. OnRender then draws both strokes from the current rectangle, snapped to
' pixels by guideline sets.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Media

Public Class GridSelectionBorderAdorner
    Inherits Adorner

    ''' <summary>
    ''' Side length of the square thumb, used both for its size and for the box it is arranged in.
    ''' </summary>
    Private Const SIZE As Integer = 6

    Private _rect As Rect
    Private ReadOnly _thumb As Thumb
    ''' <summary>
    ''' Holds the thumb as the adorner's only visual child; the two overrides below expose it so WPF
    ''' renders it.
    ''' </summary>
    Private ReadOnly _visualChildren As VisualCollection

    Public Sub New(adornedElement As UIElement, rect As Rect)
        MyBase.New(adornedElement)
        _rect = rect
        _visualChildren = New VisualCollection(Me)

        'Other controls could be added her but thumb is best suited here
        Dim factory = New FrameworkElementFactory(GetType(Border))
        ' The template replaces the thumb's default look with a black square that has white lines
        ' on its top and left edges only.
        factory.SetValue(Border.BackgroundProperty, Brushes.Black)
        factory.SetValue(Border.BorderBrushProperty, Brushes.White)
        factory.SetValue(Border.BorderThicknessProperty, New Thickness(1, 1, 0, 0))
        _thumb = New Thumb With {
            .Cursor = Cursor,
            .Background = New SolidColorBrush(Colors.Black),
            .Height = SIZE,
            .Width = SIZE,
            .Template = New ControlTemplate(GetType(Thumb)) With {
                                                        .VisualTree = factory
                                                                }
            }
        _visualChildren.Add(_thumb)

        ' Places the thumb once at construction; afterwards only the Rect setter moves it.
        UpdateThumbPos(rect)
    End Sub

    ''' <summary>
    ''' Arranges the thumb at the bottom-right moved 4 up and left; for rect (0,0,100,20) the thumb
    ''' spans (96,16) to (102,22), sticking 2 units past the corner.
    ''' </summary>
    Private Sub UpdateThumbPos(rect As Rect)
        If _thumb IsNot Nothing Then
            'overlap a bit the cell line borders, to look a bit better, and avoid being hidden by a panel on the right
            Dim thumbPos = rect.BottomRight
            thumbPos.Offset(-4, -4)
            _thumb.Arrange(New Rect(thumbPos, New Size(SIZE, SIZE)))
            InvalidateVisual()
        End If
    End Sub

    Protected Overrides Function GetVisualChild(index As Integer) As Visual
        Return _visualChildren(index)
    End Function

    Protected Overrides ReadOnly Property VisualChildrenCount As Integer
        Get
            Return _visualChildren.Count
        End Get
    End Property

    Public Property Rect As Rect
        Get
            Return _rect
        End Get
        Set(value As Rect)
            ' Storing first matters, because UpdateThumbPos invalidates the visual and OnRender
            ' reads _rect.
            _rect = value
            UpdateThumbPos(_rect)
        End Set
    End Property

    Protected Overrides Sub OnRender(drawingContext As DrawingContext)
        MyBase.OnRender(drawingContext)
        ' Black goes first so the white stroke is painted over it.
        AddOuterBlackBorder(drawingContext)
        AddInnerWhiteBorder(drawingContext)
    End Sub

    Private Sub AddInnerWhiteBorder(drawingContext As DrawingContext)
        Dim brush = New SolidColorBrush(Colors.White)
        Dim pen = New Pen(brush, 1)
        pen.Freeze()
        Dim offset = pen.Thickness / 2

        Dim borderRect = _rect
        'Necessary, otherwise an out of memory occurs, because negative dimensions
        If borderRect.Width <> 0 Then
            ' Pulls the white stroke 3 units inside the black one; a 100x20 rect becomes 97x17.
            borderRect.Width -= 3
        End If
        If borderRect.Height <> 0 Then
            borderRect.Height -= 3
        End If
        'Note to imitate the original the start and end point needs to be on the border
        Dim startPoint = borderRect.BottomRight
        ' Start sits 1 above and end 1 left of the corner; for 97x17 at the origin that gives
        ' (97,16) and (96,17).
        startPoint.Offset(0, -1)
        Dim endPoint = borderRect.BottomRight
        endPoint.Offset(-1, 0)

        Dim guidelines = CreateGuidelines(borderRect, startPoint, endPoint, offset)
        Dim geometry = CreateGeometry(borderRect, startPoint, endPoint)

        drawingContext.PushGuidelineSet(guidelines)
        drawingContext.DrawGeometry(Nothing, pen, geometry)
        drawingContext.Pop()
    End Sub

    Private Sub AddOuterBlackBorder(drawingContext As DrawingContext)
        Dim brush = New SolidColorBrush(Colors.Black)
        Dim pen = New Pen(brush, 2)
        pen.Freeze()
        Dim offset = pen.Thickness / 2

        Dim borderRect = _rect
        ' Moves the black frame up-left by 1 without resizing, so its 2-unit stroke lies outside
        ' the white one.
        borderRect.Offset(-1, -1)
        'Note to imitate the original the start and end point needs to be on the border
        Dim startPoint = borderRect.BottomRight
        ' Leaves a 3-unit gap on each side of the corner; rect (0,0,100,20) gives corner (99,19),
        ' start (99,16), end (96,19).
        startPoint.Offset(0, -3)
        Dim endPoint = borderRect.BottomRight
        endPoint.Offset(-3, 0)

        Dim guidelines = CreateGuidelines(borderRect, startPoint, endPoint, offset)
        Dim geometry = CreateGeometry(borderRect, startPoint, endPoint)

        drawingContext.PushGuidelineSet(guidelines)
        drawingContext.DrawGeometry(Nothing, pen, geometry)
        drawingContext.Pop()
    End Sub


    ''' <summary>
    ''' Receives half the pen thickness, not the full width, as the shift for each edge line and for
    ''' the two open ends.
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

        Dim geometry = New StreamGeometry()
        Using context = geometry.Open()
            ' The figure is open and drawn with no brush, running from the start point up the
            ' right edge, across the top, down the left side and along the bottom to the end
            ' point.
            context.BeginFigure(startPoint, True, False)
            context.LineTo(borderRect.TopRight, True, False)
            context.LineTo(borderRect.TopLeft, True, False)
            context.LineTo(borderRect.BottomLeft, True, False)
            context.LineTo(endPoint, True, False)
        End Using
        geometry.Freeze()
        Return geometry
    End Function

End Class
