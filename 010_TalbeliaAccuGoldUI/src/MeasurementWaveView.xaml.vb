' Connects a wave view model taken from the DataContext to this control's wave element and ROI
' behavior, and forwards visibility changes to it. Linking is tried in the constructor and again
' on each DataContext change until it succeeds once. After that, the cached view model is kept for
' the control's lifetime.
Imports System.Windows
Imports System.Windows.Controls
Imports Obdedex.MeasurementFramework.Formats
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Wave

Public Class MeasurementWaveView
    Inherits TrackingUserControl

    '---------------
    ' Fields
    Private _viewModel As MeasurementWaveViewModel
    ''' <summary>
    ''' Set once the view model's targets are assigned and never reset, so later DataContext changes
    ''' do not relink.
    ''' </summary>
    Private _isLinked As Boolean = False
    Private _isCached As Boolean = False

    'Ctor
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        'Try to link the view model 
        If TryCacheViewModel() Then
            LinkViewModelWaveTarget()
        End If
    End Sub

    Private Sub MeasurementWaveView_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
    End Sub

    Private Sub MeasurementWaveViewLoaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    End Sub

    Private Sub MeasurementWaveViewUnloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
    End Sub

    Private Sub MeasurementWaveViewDataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        'Try to link the view model once DataContext is available
        If Not _isLinked AndAlso TryCacheViewModel() Then
            LinkViewModelWaveTarget()
        End If
    End Sub

    Private Sub OnIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' Both flags must be set, because _viewModel stays Nothing until caching succeeds.
        If _isCached AndAlso _isLinked Then
            ReportVisibilityChanged(CBool(e.NewValue))
        End If
    End Sub

    Private Sub ReportVisibilityChanged(isVisible As Boolean)
        _viewModel.IsVisibleChanged(isVisible)
    End Sub

    Private Sub LinkViewModelWaveTarget()
        ' Only empty slots are filled, so a target already set on the view model is left in place.
        If _viewModel.WaveTarget Is Nothing Then
            _viewModel.WaveTarget = WaveItemsWave
        End If
        If _viewModel.RoiBehavior Is Nothing Then
            _viewModel.RoiBehavior = RoiBehavior
        End If

        _isLinked = True
    End Sub

    Private Function TryCacheViewModel() As Boolean
        ' Once a view model is cached, the DataContext is not read again, so replacing it has no
        ' effect here.
        If _viewModel Is Nothing Then
            Dim vm = TryCast(DataContext, MeasurementWaveViewModel)
            If vm IsNot Nothing Then
                _viewModel = vm
                _isCached = True
            Else
                _isCached = False
            End If
        Else
            _isCached = True
        End If
        Return _isCached
    End Function
End Class
