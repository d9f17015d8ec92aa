Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

''' <summary>
''' Chooses the device connection: the locator's DeviceSwitchViewModel lists the connection
''' types and takes the selected one.
''' </summary>
Public Class DeviceSwitch
    Inherits ComboBox

    Public Sub New()
        DisplayMemberPath = "Name"
        SetBinding(DataContextProperty, New Binding("DeviceSwitchViewModel") With {.Source = Application.Current?.TryFindResource("ViewModelLocator")})
        SetBinding(ItemsSourceProperty, New Binding("DeviceConnections"))
        SetBinding(SelectedItemProperty, New Binding("SelectedDeviceConnection") With {.Mode = BindingMode.TwoWay})
        SetBinding(IsEnabledProperty, New Binding("CanSwitchConnection"))
    End Sub
End Class
