' Gives the MeasurementWaveViewModel this view's wave control and ROI behavior, then forwards
' visibility changes to it. Linking happens once, in the constructor or on the first DataContext
' change that yields the view model. TryCacheViewModel keeps the first view model it finds.
' Visibility is reported only after linking, because ReportVisibilityChanged calls through the
' cached view model.
Imports System.Windows
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Wave
Imports Talbelia.AccuGold.UI.Controls
''' <summary>
''' Interaction logic for MeasurementWaveView.xaml
''' </summary>
Partial Public Class MeasurementWaveView
Inherits TrackingUserControl
    Private _viewModel As MeasurementWaveViewModel
    ''' <summary>
    ''' Set only by LinkViewModelWaveTarget and never cleared, so a later DataContext change does
    ''' not link again.
    ''' </summary>
    Private _isLinked As Boolean = False
    Private _isCached As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' Links here when DataContext already holds a MeasurementWaveViewModel; a view made by a
        ' DataTemplate gets it later and links in MeasurementWaveViewDataContextChanged.
        If TryCacheViewModel() Then
            LinkViewModelWaveTarget()
        End If
    End Sub

    Private Sub MeasurementWaveViewDataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        If Not _isLinked AndAlso TryCacheViewModel() Then
            LinkViewModelWaveTarget()
            ' A visibility change before linking was dropped, so the view model hears the current one.
            ReportVisibilityChanged(IsVisible)
        End If
    End Sub

    Private Sub MeasurementWaveView_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

    End Sub

    Private Sub MeasurementWaveViewLoaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    End Sub

    Private Sub MeasurementWaveViewUnloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded

    End Sub

    Private Sub OnIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' Both flags are checked because _viewModel is Nothing until it has been cached.
        If _isCached AndAlso _isLinked Then
            ReportVisibilityChanged(CBool(e.NewValue))
        End If
    End Sub

    Private Sub ReportVisibilityChanged(isVisible As Boolean)
        _viewModel.IsVisibleChanged(isVisible)
    End Sub

    Private Sub LinkViewModelWaveTarget()
        ' Targets the view model already holds are kept, and only empty ones receive this view's
        ' controls.
        If _viewModel.WaveTarget Is Nothing Then
            _viewModel.WaveTarget = WaveItemsWave
        End If

        If _viewModel.RoiBehavior Is Nothing Then
            _viewModel.RoiBehavior = RoiBehavior
        End If

        _isLinked = True
    End Sub

    Private Function TryCacheViewModel() As Boolean
        ' Once cached, the view model is never replaced, even if DataContext later holds a
        ' different one. A DataContext of another type returns False.
        If _viewModel Is Nothing Then
            Dim vm = TryCast(DataContext, MeasurementWaveViewModel)
            If vm IsNot Nothing Then
                _viewModel = vm
                _isCached = True
                Return True
            Else
                _isCached = False
            End If
        Else
            _isCached = True
        End If

        Return _isCached
    End Function
End Class
