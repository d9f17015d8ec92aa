Imports System.Windows.Controls
Imports System.Windows.Data

''' <summary>
''' Opens the device settings menu of the device bar it sits in (DataContext: the device bar
''' view model).
''' </summary>
Public Class DeviceSettingsButton
    Inherits Button

    Public Sub New()
        Content = "Settings"
        SetBinding(CommandProperty, New Binding("DeviceSettingsViewModel.ToggleVisibilityCommand"))
    End Sub
End Class
