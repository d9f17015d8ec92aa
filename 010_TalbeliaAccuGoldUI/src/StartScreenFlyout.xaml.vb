' Backs the start screen flyout: it moves the actions panel when reach-out messages show outside
' companion mode, and the language button opens its menu below itself.
Imports System.Windows
Imports System.Windows.Controls
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports Talbelia.AccuGold.ViewModel

<CLSCompliant(False)>
Partial Public Class StartScreenFlyout
    Inherits TrackingMetroFlyout

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' DataContext is read right after InitializeComponent; if it isn't a StartScreenViewModel
        ' yet, the default margin stays.
        Dim model = TryCast(Me.DataContext, StartScreenViewModel)

        If model IsNot Nothing Then
            If model.AreReachOutMessagesVisible AndAlso Not model.IsInCompanionMode Then
                ActionsPanel.Margin = New Thickness(150, -35, 100, 0)
            End If
        End If

    End Sub
    Private Sub LanguageButton_Click(sender As Object, e As RoutedEventArgs) Handles LanguageButton.Click
        With LanguageButtonContextMenu
            .Placement = Primitives.PlacementMode.Bottom
            .PlacementTarget = LanguageButton
            .IsOpen = True
        End With
    End Sub
End Class
