Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Controls
    ''' <summary>
    ''' The main screen inside MainWindow: the menu bar on top, the device bar for the locator's
    ''' current DeviceBarViewModel under it, and the measurement tabs filling the rest.
    ''' </summary>
    Public Class MainView
        Inherits TrackingUserControl

        Public Sub New()
            Dim panel As New DockPanel
            Dim menuBar As New MenuBarControl
            DockPanel.SetDock(menuBar, Dock.Top)
            panel.Children.Add(menuBar)

            Dim deviceBar As New KlondikeControl
            DockPanel.SetDock(deviceBar, Dock.Top)
            deviceBar.SetBinding(DataContextProperty, New Binding("DeviceBarViewModel") With {.Source = Application.Current?.TryFindResource("ViewModelLocator")})
            panel.Children.Add(deviceBar)

            panel.Children.Add(New DesktopViewControl)
            Content = panel
        End Sub
    End Class
End Namespace
