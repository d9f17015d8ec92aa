' Code-behind for a flyout whose content is declared entirely in its paired XAML.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Converters
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.AccuGold.ViewModel

<CLSCompliant(False)>
Partial Public Class AppMenuFlyout
    Inherits TrackingMetroFlyout
#Region "Construction and destruction"

    ''' <summary>
    ''' Loads the XAML-declared content into this instance.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#End Region
End Class
