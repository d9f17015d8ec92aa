' Groups the view model's AdditionalInfoItems by each item's Group property, so a list bound to
' that collection shows separated sections. On the first Loaded event the view model is taken from
' DataContext and grouping is applied. Afterwards, whenever the view model reports a change of
' AdditionalInfoItems, grouping is applied again to the new collection.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Additional
Imports Talbelia.AccuGold.UI.Controls

Public Class MeasurementAdditionalView
    Inherits TrackingUserControl

    ''' <summary>
    ''' WithEvents makes assigning this field attach the PropertyChanged handler below, and detach
    ''' it from any previous instance.
    ''' </summary>
    Private WithEvents _viewModel As MeasurementAdditionalViewModel

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub RebuildTargetListWithSeparators()
        ' The default view belongs to this collection instance, so a replaced collection has to be
        ' grouped again.
        Dim collectionView = CollectionViewSource.GetDefaultView(_viewModel.AdditionalInfoItems)
        collectionView.GroupDescriptions.Add(New PropertyGroupDescription("Group"))
    End Sub

    Private Sub MeasurementAdditionalView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Only the first Loaded reads DataContext; a later Loaded keeps the view model already
        ' held.
        If _viewModel Is Nothing Then
            _viewModel = TryCast(DataContext, MeasurementAdditionalViewModel)
            RebuildTargetListWithSeparators()
        End If
    End Sub

    Private Sub OnViewModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _viewModel.PropertyChanged
        Select Case e.PropertyName
            Case NameOf(MeasurementAdditionalViewModel.AdditionalInfoItems)
                RebuildTargetListWithSeparators()
        End Select
    End Sub
End Class
