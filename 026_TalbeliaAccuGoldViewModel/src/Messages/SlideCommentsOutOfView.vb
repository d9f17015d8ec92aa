Namespace Messages
    ''' <summary>
    ''' Slide comments out of view of the graph-view.
    ''' </summary>
    ''' <remarks></remarks>
	Public Class SlideCommentsOutOfView
	End Class
End Namespace
