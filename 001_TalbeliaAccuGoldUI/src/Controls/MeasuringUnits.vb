Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Controls
    ''' <summary>
    ''' The optional device settings shown in MainWindow's DeviceOptionalSettingsFlyout: the
    ''' optional settings view model of the locator's current device bar.
    ''' </summary>
    Public Class MeasuringUnits
        Inherits TrackingUserControl

        Public Sub New()
            Dim presenter As New ContentControl
            presenter.SetBinding(ContentControl.ContentProperty, New Binding("DeviceBarViewModel.DeviceOptionalSettingsViewModel") With {.Source = Application.Current?.TryFindResource("ViewModelLocator")})
            Content = presenter
        End Sub
    End Class
End Namespace
