' Ties the WaveItemsMatrix to the preview wave view model of a CompanionViewModel DataContext,
' forwards visibility changes to it, and picks a visual state by height. Visibility is forwarded
' only after the constructor has cached the view model and set the matrix as its wave target.
' Clicking the matrix while waves exist sends messages that leave companion mode and request the
' wave view.
Imports GalaSoft.MvvmLight.Messaging

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main

Public Class CompanionView

    Private _viewModel As CompanionViewModel
    Private _isCached As Boolean = False
    Private _isLinked As Boolean = False

    Sub New()
        InitializeComponent()
        ' Caching and linking are tried only here, so both depend on DataContext already holding a
        ' CompanionViewModel right after InitializeComponent.
        If TryCacheViewModel() Then
            LinkViewModelWaveTarget()
        End If
    End Sub

    Private Sub OnIsVisibleChanged(ByVal sender As Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        If _isCached AndAlso _isLinked Then
            _viewModel.PreviewWaveViewModel.IsVisibleChanged(CBool(e.NewValue))
        End If
    End Sub

    ''' <summary>
    ''' Keeps an already cached view model; otherwise takes DataContext only when it is a
    ''' CompanionViewModel, leaving _isCached False for Nothing or another type.
    ''' </summary>
    Private Function TryCacheViewModel() As Boolean
        If _viewModel Is Nothing Then
            Dim viewModel = TryCast(DataContext, CompanionViewModel)
            If Not viewModel Is Nothing Then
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
        ' A missing PreviewWaveViewModel leaves _isLinked False, which keeps OnIsVisibleChanged
        ' from forwarding anything.
        If _isCached AndAlso Not _viewModel.PreviewWaveViewModel Is Nothing Then
            _viewModel.PreviewWaveViewModel.WaveTarget = Me.WaveItemsMatrix
            _isLinked = True
        Else
            _isLinked = False
        End If
    End Sub

    Private Sub WaveItemsMatrix_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles WaveItemsMatrix.MouseUp
        ' Reads DataContext afresh instead of the cached field; the companion-mode toggle is sent
        ' before the wave-view request.
        Dim viewModel = TryCast(DataContext, CompanionViewModel)
        If Not viewModel Is Nothing Then
            If viewModel.PreviewWaveViewModel.HasWaves Then
                Messenger.Default.Send(New ToggleWindowCompanionModeMessage())
                Messenger.Default.Send(New ChangeToMeasurementWaveViewMessage())
            End If
        End If
    End Sub

    Private Sub CompanionView_SizeChanged(sender As Object, e As System.Windows.SizeChangedEventArgs) Handles Me.SizeChanged
        ' A height of 749.5 picks LowHeightState, while exactly 750 or more picks DefaultState.
        If e.NewSize.Height < 750 Then
            SetVisualState(LowHeightState)
        Else
            SetVisualState(DefaultState)
        End If
    End Sub

    Private Sub SetVisualState(ByVal state As VisualState)
        ' Skips GoToState when the group is already in that state, so resizing within one range
        ' doesn't replay the transition.
        If Me.LowHeightVisualStateGroup.CurrentState IsNot state Then
            VisualStateManager.GoToState(Me, state.Name, True)
        End If
    End Sub

End Class
