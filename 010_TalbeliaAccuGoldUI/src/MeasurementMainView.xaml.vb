' Gives the preview wave view model the WaveItemsMatrix element as its WaveTarget. A mouse up on
' that matrix sends a navigation message that switches to the wave view, but only when waves
' exist. Caching and linking run once, in the constructor. _isCached and _isLinked record whether
' a view model was found and whether the link was made. Visibility changes are forwarded only when
' both flags are set.
Imports System.Windows
Imports System.Windows.Input
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Wave

Public Class MeasurementMainView
    Inherits TrackingUserControl
    Private _viewModel As MeasurementMainViewModel

    Private _isCached As Boolean = False
    Private _isLinked As Boolean = False


    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' The link is attempted only if DataContext already holds a MeasurementMainViewModel at
        ' construction; otherwise both flags stay False.
        If TryCacheViewModel() Then
            LinkViewModelWaveTarget()
        End If

    End Sub

#Region "Events"

    Private Shared Sub MeasurementMainViewIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
    End Sub

    Private Shared Sub MeasurementMainViewLoaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    End Sub

    Private Shared Sub MeasurementMainViewUnloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
    End Sub


    Private Sub OnIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' Both flags together guarantee that _viewModel and its PreviewWaveViewModel were non-null
        ' when linked.
        If _isCached AndAlso _isLinked Then
            _viewModel.PreviewWaveViewModel.IsVisibleChanged(CBool(e.NewValue))
        End If
    End Sub


#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns True whenever a view model is held. One already cached is kept even if DataContext
    ''' has since changed.
    ''' </summary>
    Private Function TryCacheViewModel() As Boolean
        If _viewModel Is Nothing Then
            Dim viewModel = TryCast(DataContext, MeasurementMainViewModel)
            If viewModel IsNot Nothing Then
                _viewModel = viewModel
                _isCached = True
            Else
                _isCached = False
            End If
        Else
            _isCached = True
        End If
        Return _isCached
    End Function

    Private Sub LinkViewModelWaveTarget()
        ' Without a PreviewWaveViewModel there is nothing to attach the matrix to, so _isLinked is
        ' cleared.
        If _isCached AndAlso _viewModel.PreviewWaveViewModel IsNot Nothing Then
            _viewModel.PreviewWaveViewModel.WaveTarget = WaveItemsMatrix
            _isLinked = True
        Else
            _isLinked = False
        End If
    End Sub

    Private Sub WaveItemsMatrix_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles WaveItemsMatrix.MouseUp
        ' DataContext is read fresh here rather than using the cached field, so this works even
        ' when the constructor found no view model.
        Dim viewModel = TryCast(DataContext, MeasurementMainViewModel)
        If viewModel IsNot Nothing AndAlso viewModel.PreviewWaveViewModel.HasWaves Then
            ' The message goes out through the default Messenger; whichever recipient is
            ' registered for it performs the view change.
            Messenger.Default.Send(New ChangeToMeasurementWaveViewMessage())
        End If
    End Sub

#End Region

End Class
