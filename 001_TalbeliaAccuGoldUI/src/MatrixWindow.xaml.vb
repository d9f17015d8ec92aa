' On deactivation, the window re-applies Topmost from the stay-on-top flag of its
' MainWindowViewModel data context's measurement view model.
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.AccuGold.ViewModel.ViewModels
<CLSCompliant(False)>
Public Class MatrixWindow
    Private Sub MatrixWindow_Deactivated(sender As Object, e As EventArgs) Handles Me.Deactivated
        Me.Topmost = TryCast(Me.DataContext, MainWindowViewModel).MeasurementViewModel.IsMatrixWindowStayOnTopEnabled
    End Sub
End Class
