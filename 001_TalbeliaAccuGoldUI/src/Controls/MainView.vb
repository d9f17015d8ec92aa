Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Controls
    ''' <summary>
    ''' The main screen inside MainWindow: the menu bar on top, the dev mode banner and the trial
    ''' status under it, then the device switch, the connection control, the device bar for the
    ''' locator's current DeviceBarViewModel and the battery; the session title and the measurement
    ''' header; the quick list on the left, the comments (and in companion mode the companion view)
    ''' on the right, and the measurement tabs filling the rest.
    ''' </summary>
    Public Class MainView
        Inherits TrackingUserControl

        Public Sub New()
            Dim locator = Application.Current?.TryFindResource("ViewModelLocator")
            Dim panel As New DockPanel
            Dim menuBar As New MenuBarControl
            DockPanel.SetDock(menuBar, Dock.Top)
            panel.Children.Add(menuBar)
            AddDocked(panel, New DevModeBanner, Dock.Top)
            AddDocked(panel, New TrialStatusWarning, Dock.Top)

            Dim deviceRow As New StackPanel With {.Orientation = Orientation.Horizontal}
            DockPanel.SetDock(deviceRow, Dock.Top)
            deviceRow.Children.Add(New DeviceSwitch)
            deviceRow.Children.Add(New YukonConnectionControl)
            Dim deviceBar As New KlondikeControl
            deviceBar.SetBinding(DataContextProperty, New Binding("DeviceBarViewModel") With {.Source = locator})
            deviceRow.Children.Add(deviceBar)
            deviceRow.Children.Add(New BatteryIndicator)
            panel.Children.Add(deviceRow)

            AddDocked(panel, New SessionTitleHeader, Dock.Top)
            Dim header As New MeasurementHeader
            header.SetBinding(DataContextProperty, New Binding("MainWindowViewModel.MeasurementViewModel.Header") With {.Source = locator})
            AddDocked(panel, header, Dock.Top)
            AddDocked(panel, New QuickList, Dock.Left)
            AddDocked(panel, New CommentsControl, Dock.Right)
            Dim companion As New CompanionView
            companion.SetBinding(VisibilityProperty, New Binding("MainWindowViewModel.IsInCompanionMode") With {.Source = locator, .Converter = New BooleanToVisibilityConverter})
            AddDocked(panel, companion, Dock.Right)

            panel.Children.Add(New DesktopViewControl)
            Content = panel
        End Sub

        Private Shared Sub AddDocked(panel As DockPanel, element As UIElement, dock As Dock)
            DockPanel.SetDock(element, dock)
            panel.Children.Add(element)
        End Sub
    End Class
End Namespace
