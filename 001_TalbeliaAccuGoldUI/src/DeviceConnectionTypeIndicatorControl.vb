Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

''' <summary>
''' Shows the name of the selected device connection from the locator's DeviceSwitchViewModel.
''' </summary>
Public Class DeviceConnectionTypeIndicatorControl
    Inherits TextBlock

    Public Sub New()
        VerticalAlignment = VerticalAlignment.Center
        SetBinding(TextProperty, New Binding("DeviceSwitchViewModel.SelectedDeviceConnection.Name") With {.Source = Application.Current?.TryFindResource("ViewModelLocator")})
    End Sub
End Class
