' The view hands its WaveItemsMatrix control to the preview wave view model as the WaveTarget.
' TryCacheViewModel first stores the MeasurementMainViewModel from the DataContext and sets
' _isCached, and LinkViewModelWaveTarget then reads that flag. So the two always run in that
' order, either in the constructor or on a DataContext change. Once _isLinked is set, visibility
' changes are forwarded to the preview. A mouse up on the matrix sends a navigation message to the
' wave view.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Wave
Imports GalaSoft.MvvmLight.Messaging

''' <summary>
''' The main measurement view.
''' </summary>
Public Class MeasurementMainView
    Inherits TrackingUserControl

#Region "Members"

    ''' <summary>
    ''' This is assigned only while Nothing, so a later DataContext with another view model does not
    ''' replace it.
    ''' </summary>
    Private _viewModel As MeasurementMainViewModel
    Private _isCached As Boolean = False
    ''' <summary>
    ''' This is set only after WaveTarget has been assigned, and it gates visibility forwarding.
    ''' </summary>
    Private _isLinked As Boolean = False

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Standard constructor
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Links here when DataContext already holds a MeasurementMainViewModel; a view made by a
        ' DataTemplate gets it later and links in MeasurementMainViewDataContextChanged.
        If TryCacheViewModel() Then
            LinkViewModelWaveTarget()
        End If

    End Sub

    Private Sub MeasurementMainViewDataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' After linking succeeds, further DataContext changes are ignored here.
        If Not _isLinked AndAlso TryCacheViewModel() Then
            LinkViewModelWaveTarget()
            ' A visibility change before linking was dropped, so the preview hears the current one.
            If _isLinked Then _viewModel.PreviewWaveViewModel.IsVisibleChanged(IsVisible)
        End If
    End Sub

#End Region

#Region "Events"

    Private Shared Sub MeasurementMainViewIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged

    End Sub

    Private Shared Sub MeasurementMainViewLoaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    End Sub

    Private Shared Sub MeasurementMainViewUnloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded

    End Sub

    Private Sub OnIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)

        ' Both flags must be set, so a change before linking is dropped.
        If _isCached AndAlso _isLinked Then
            _viewModel.PreviewWaveViewModel.IsVisibleChanged(CBool(e.NewValue))
        End If

    End Sub

    Private Sub WaveItemsMatrix_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles WaveItemsMatrix.MouseUp
        ' This reads the current DataContext rather than the cached view model, so it also works
        ' before linking.
        Dim lViewModel As MeasurementMainViewModel = TryCast(DataContext, MeasurementMainViewModel)

        If lViewModel IsNot Nothing AndAlso lViewModel.PreviewWaveViewModel.HasWaves Then
            Messenger.Default.Send(Of ChangeToMeasurementWaveViewMessage)(New ChangeToMeasurementWaveViewMessage())
        End If
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' This returns whether a view model is held. For example, with DataContext Nothing it returns
    ''' False; once a MeasurementMainViewModel is set it returns True and caches it.
    ''' </summary>
    Private Function TryCacheViewModel() As Boolean

        If _viewModel Is Nothing Then
            Dim lMainViewModel = TryCast(DataContext, MeasurementMainViewModel)

            If lMainViewModel IsNot Nothing Then
                _viewModel = lMainViewModel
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

        ' If PreviewWaveViewModel is Nothing, _isLinked stays False, so the next DataContext
        ' change tries the link again.
        If _isCached AndAlso _viewModel.PreviewWaveViewModel IsNot Nothing Then
            _viewModel.PreviewWaveViewModel.WaveTarget = WaveItemsMatrix
            _isLinked = True
        Else
            _isLinked = False
        End If

    End Sub

#End Region

End Class
