Namespace Messages
''' <summary>
''' Marker for Views.ActivateLogically which causes the main window to come to the foreground.
''' </summary>
''' <remarks></remarks>
	Public Class BringMainWindowToForeground

    End Class
End Namespace
