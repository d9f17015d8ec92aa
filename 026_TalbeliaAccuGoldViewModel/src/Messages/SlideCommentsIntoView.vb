Namespace Messages
    ''' <summary>
    ''' Slide comments into view of the graph-view.
    ''' </summary>
    ''' <remarks></remarks>
	Public Class SlideCommentsIntoView
	End Class
End Namespace
