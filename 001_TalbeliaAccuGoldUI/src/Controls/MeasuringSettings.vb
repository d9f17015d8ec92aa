Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Controls
    ''' <summary>
    ''' The device settings shown in MainWindow's DeviceSettingsFlyout: the settings view model
    ''' of the locator's current device bar.
    ''' </summary>
    Public Class MeasuringSettings
        Inherits TrackingUserControl

        Public Sub New()
            Dim presenter As New ContentControl
            presenter.SetBinding(ContentControl.ContentProperty, New Binding("DeviceBarViewModel.DeviceSettingsViewModel") With {.Source = Application.Current?.TryFindResource("ViewModelLocator")})
            Content = presenter
        End Sub
    End Class
End Namespace
