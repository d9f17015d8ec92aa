Imports System.Windows
Imports System.Windows.Media

Namespace Formats.Rendering

    ''' <summary>
    ''' Something drawn in the wave graph (a wave, an interval band, grid lines).
    ''' </summary>
    Public Interface IGraphRenderable

        Property Visibility As Visibility

        ''' <summary>
        ''' Raised when Visibility changed, so that the graph is drawn again.
        ''' </summary>
        Event VisibilityChanged As EventHandler

        ''' <summary>
        ''' Draws onto the context, for the view port shown on an area of the given size.
        ''' </summary>
        Sub Render(context As DrawingContext, viewPort As ViewPortData, size As Size)

    End Interface

End Namespace
