' Serves as a wave preview that draws no grid lines and hands every wave update to an owned view
' model for downloading full-resolution waves. It turns on the wave message whenever that child
' reports its overlay as visible. The child is built from the app settings in the constructor, and
' it is cleaned up before the base class.
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Wave
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main
Imports Obdedex.MeasurementFramework.Profiles

Namespace ViewModels.MeasurementViewModels.Main

    Public Class PreviewWaveViewModel
        Inherits WaveViewModelBase

        Private ReadOnly _downloadFullResolutionWaveViewModel As DownloadFullResolutionWaveViewModel

        Public ReadOnly Property DownloadFullResolutionWaveViewModel As DownloadFullResolutionWaveViewModel
            Get
                Return _downloadFullResolutionWaveViewModel
            End Get
        End Property

        Public Sub New(bandwidthFilterViewModel As BandwidthFilterViewModel, autoProfile As AutoProfile, appSettings As SettingsWrapper)
            MyBase.New(bandwidthFilterViewModel, autoProfile)

            _downloadFullResolutionWaveViewModel = New DownloadFullResolutionWaveViewModel(appSettings)
        End Sub

        ''' <summary>
        ''' The empty override means the preview adds no grid lines to the graph for new waves.
        ''' </summary>
        Protected Overrides Sub AddGridLines(myGrid As Obdedex.MeasurementFramework.Formats.ObservableCollectionOfGraphRenderable, newWaves As Obdedex.MeasurementFramework.Formats.FormattedMeasurementItemCollectionForGraphRepresentation)
        End Sub

        Protected Overrides Sub UpdateWaveAndWarningsInternal(hasWaves As Boolean, waveItems As Obdedex.MeasurementFramework.Measurement.MeasurementItemCollection, measurement As Obdedex.MeasurementFramework.Measurement.SingleMeasurement)
            Me.DownloadFullResolutionWaveViewModel.Update(hasWaves, waveItems, measurement)
            ' This method only ever sets the message visible and never sets it back to False.
            If Me.DownloadFullResolutionWaveViewModel.IsOverlayVisible Then
                IsWaveMessageVisible = True
            End If
        End Sub

        Public Overrides Sub Cleanup()
            ' The owned child is cleaned up first, while the base state it may have been updated
            ' from still exists.
            _downloadFullResolutionWaveViewModel.Cleanup()
            MyBase.Cleanup()
        End Sub
    End Class
End Namespace
