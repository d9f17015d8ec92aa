Namespace Controls
    ''' <summary>
    ''' The start menu shown in MainWindow's StartMenuFlyout: the app menu's home view, whose
    ''' DataContext MainWindow sets to the locator's StartMenuViewModel.
    ''' </summary>
    Public Class MainMenu
        Inherits TrackingUserControl

        Public Sub New()
            Content = New AppMenuHomeView
        End Sub
    End Class
End Namespace
