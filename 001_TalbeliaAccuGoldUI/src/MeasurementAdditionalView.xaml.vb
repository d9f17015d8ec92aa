' On its first load, the view takes its view model from the DataContext and groups the
' AdditionalInfoItems list by each item's Group property. It does this by adding a group
' description to that collection's default view. The grouping is applied again each time the view
' model reports that AdditionalInfoItems changed.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Additional
Imports Talbelia.AccuGold.ViewModel.Commands

''' <summary>
''' The measurement page view.
''' </summary>
Public Class MeasurementAdditionalView
    Inherits TrackingUserControl

#Region "Members"

    ''' <summary>
    ''' WithEvents attaches the PropertyChanged handler as soon as this field is assigned in the
    ''' Loaded handler.
    ''' </summary>
    Private WithEvents _viewModel As MeasurementAdditionalViewModel

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Standard constructor.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

#End Region

#Region "Events"

    Private Sub MeasurementAdditionalView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Later Loaded events leave the view model and its grouping as they are.
        If _viewModel Is Nothing Then
            _viewModel = TryCast(DataContext, MeasurementAdditionalViewModel)
            RebuildTargetListWithSeparators()
        End If

    End Sub

    Private Sub OnViewModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _viewModel.PropertyChanged

        If e.PropertyName = "AdditionalInfoItems" Then
            RebuildTargetListWithSeparators()
        End If

    End Sub

#End Region

    ''' <summary>
    ''' A new AdditionalInfoItems collection gets a fresh default view with no grouping, which is
    ''' why a property change calls this again.
    ''' </summary>
    Private Sub RebuildTargetListWithSeparators()

        ' add a grouping by element .Group to the list view
        CollectionViewSource.GetDefaultView(_viewModel.AdditionalInfoItems).GroupDescriptions.
            Add(New PropertyGroupDescription("Group"))

    End Sub

End Class
