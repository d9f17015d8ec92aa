Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Controls
    ''' <summary>
    ''' The main screen inside MainWindow: the menu bar on top, under it the device switch, the
    ''' connection control and the device bar for the locator's current DeviceBarViewModel, and
    ''' the measurement tabs filling the rest.
    ''' </summary>
    Public Class MainView
        Inherits TrackingUserControl

        Public Sub New()
            Dim panel As New DockPanel
            Dim menuBar As New MenuBarControl
            DockPanel.SetDock(menuBar, Dock.Top)
            panel.Children.Add(menuBar)

            Dim deviceRow As New StackPanel With {.Orientation = Orientation.Horizontal}
            DockPanel.SetDock(deviceRow, Dock.Top)
            deviceRow.Children.Add(New DeviceSwitch)
            deviceRow.Children.Add(New YukonConnectionControl)
            Dim deviceBar As New KlondikeControl
            deviceBar.SetBinding(DataContextProperty, New Binding("DeviceBarViewModel") With {.Source = Application.Current?.TryFindResource("ViewModelLocator")})
            deviceRow.Children.Add(deviceBar)
            panel.Children.Add(deviceRow)

            panel.Children.Add(New DesktopViewControl)
            Content = panel
        End Sub
    End Class
End Namespace
