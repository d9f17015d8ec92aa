' Each time the window loses focus, it re-reads whether it should stay on top from the main view
' model's measurement setting.
Imports Obdedex.BuildingBlocks.Tracking

Imports Talbelia.AccuGold.UI.Controls

<CLSCompliant(False)>
Partial Public Class MatrixWindow
    Inherits TrackingMetroWindow

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub MatrixWindow_Deactivated(sender As Object, e As EventArgs) Handles Me.Deactivated
        Topmost = TryCast(DataContext, ViewModel.ViewModels.MainWindowViewModel).MeasurementViewModel.IsMatrixWindowStayOnTopEnabled
    End Sub

End Class
