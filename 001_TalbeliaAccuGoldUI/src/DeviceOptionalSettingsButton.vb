Imports System.Windows.Controls
Imports System.Windows.Data

''' <summary>
''' Opens the optional device settings menu of the device bar it sits in (DataContext: the
''' device bar view model).
''' </summary>
Public Class DeviceOptionalSettingsButton
    Inherits Button

    Public Sub New()
        Content = "Options"
        SetBinding(CommandProperty, New Binding("DeviceOptionalSettingsViewModel.ToggleVisibilityCommand"))
    End Sub
End Class
