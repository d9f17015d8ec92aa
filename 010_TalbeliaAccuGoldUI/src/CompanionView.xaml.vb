' Code-behind for a side panel that previews waves. At construction it caches the
' CompanionViewModel from DataContext and hands the WaveItemsMatrix control to its
' PreviewWaveViewModel as the wave target, then forwards visibility changes to that view model. A
' mouse-up on the matrix broadcasts messages that put the window in companion mode and switch to
' the wave view. The panel's height picks between two visual states.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Threading
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Formats
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.AccuGold.UI.Screens
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main
Imports Obdedex.MeasurementFramework.Screens
Imports Talbelia.AccuGold.UI.Spectrogram

Partial Public Class CompanionView
    ''' <summary>
    ''' Filled at most once, and only from the constructor path, so a later DataContext change is
    ''' not seen by the visibility handler.
    ''' </summary>
    Private _viewModel As CompanionViewModel
    Private _isCached As Boolean = False
    ''' <summary>
    ''' Both this flag and _isCached must be True before visibility changes are forwarded.
    ''' </summary>
    Private _isLinked As Boolean = False
    Public Sub New()
        InitializeComponent()
        ' Linking needs DataContext to already be a CompanionViewModel when the constructor runs;
        ' otherwise both flags stay False and OnIsVisibleChanged does nothing.
        If TryCacheViewModel() Then
            LinkViewModelWaveTarget()
        End If
    End Sub

    Private Sub OnIsVisibleChanged(ByVal sender As Object, ByVal e As DependencyPropertyChangedEventArgs)
        If _isCached AndAlso _isLinked Then
            ' e.NewValue is the new visibility value, boxed as a Boolean.
            _viewModel.PreviewWaveViewModel.IsVisibleChanged(CType(e.NewValue, Boolean))
        End If
    End Sub

    Private Function TryCacheViewModel() As Boolean
        ' An already cached view model is kept, and DataContext is not read again.
        If _viewModel Is Nothing Then
            Dim vm As CompanionViewModel = TryCast(DataContext, CompanionViewModel)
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

    Private Sub LinkViewModelWaveTarget()
        ' A missing PreviewWaveViewModel leaves _isLinked False, and the matrix is not set as the
        ' wave target.
        If _isCached AndAlso _viewModel.PreviewWaveViewModel IsNot Nothing Then
            _viewModel.PreviewWaveViewModel.WaveTarget = WaveItemsMatrix
            _isLinked = True
        Else
            _isLinked = False
        End If
    End Sub


    ''' <summary>
    ''' Event handler to intercept the click in the preview wave in the side of the screen, an take into account to put
    ''' the window in COMPANION mode.
    ''' </summary>
    ''' <remarks>
    ''' Problem with the PreviewMouseUp:
    ''' The ScrollViewerViewModel already bubbles up the PreviewMouseUp event to the parent controls. Because of this, we can't use 
    ''' the Preview pattern here.
    ''' </remarks>
    Private Sub WaveItemsMatrix_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles WaveItemsMatrix.MouseUp
        ' Reads DataContext directly instead of the cached field, so clicks still work when the
        ' constructor could not cache the view model.
        Dim vm As CompanionViewModel = TryCast(DataContext, CompanionViewModel)
        ' Clicks on a preview with no waves do nothing.
        If vm Is Nothing OrElse Not vm.PreviewWaveViewModel.HasWaves Then
            Return
        End If

        Messenger.Default.Send(Of ToggleWindowCompanionModeMessage)(New ToggleWindowCompanionModeMessage())
        ' DesktopViewControl reacts to this message by selecting its wave tab.
        Messenger.Default.Send(Of ChangeToMeasurementWaveViewMessage)(New ChangeToMeasurementWaveViewMessage())

    End Sub

    Private Sub CompanionView_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        ' For example, a height of 700 selects LowHeightState, while 750 or more selects
        ' DefaultState.
        If e.NewSize.Height < 750 Then
            SetVisualState(LowHeightState)
        Else
            SetVisualState(DefaultState)

        End If
    End Sub

    Private Sub SetVisualState(ByVal state As VisualState)
        ' Skips GoToState when the group is already in that state, so repeated size changes do not
        ' restart the transition.
        If LowHeightVisualStateGroup.CurrentState Is state Then
            Return
        End If

        VisualStateManager.GoToState(Me, state.Name, True)
    End Sub

End Class
