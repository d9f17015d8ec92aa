' A view model for one wave trace bundles the trace's graph renderable, its wave and result
' measurement items, and a brush, and each setter raises a change notification. A toggle command
' hides or shows the renderable. UpdateTo copies another instance's values through those setters,
' so bindings on an existing instance refresh without the instance being replaced.
Imports System.Windows.Media
Imports System.Windows
Imports GalaSoft.MvvmLight
Imports Obdedex.MeasurementFramework.Formats.Rendering
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking

Namespace ViewModels.MeasurementViewModels.Wave
Public Class MeasurementItemAndColor
    Inherits ViewModelBase

    Private _waveGraphRenderable As IGraphRenderable
    Private _waveMesurementItem As MeasurementItem
    Private _resultMeasurementItem As MeasurementItem
    Private _color As Brush
    Private _toggleWaveCommand As UICommand


    Public Property WaveGraphRenderable As IGraphRenderable
        Get
            Return _waveGraphRenderable
        End Get
        Set(value As IGraphRenderable)
            _waveGraphRenderable = value
            RaisePropertyChanged("WaveGraphRenderable")
        End Set
    End Property

    Public Property WaveMeasurementItem As MeasurementItem
        Get
            Return _waveMesurementItem
        End Get
        Set(value As MeasurementItem)
            _waveMesurementItem = value
            RaisePropertyChanged("WaveMeasurementItem")
        End Set
    End Property

    Public Property ResultMeasurementItem As MeasurementItem
        Get
            Return _resultMeasurementItem
        End Get
        Set(value As MeasurementItem)
            _resultMeasurementItem = value
            RaisePropertyChanged("ResultMeasurementItem")
        End Set
    End Property

    Public Property Color As Brush
        Get
            Return _color
        End Get
        Set(value As Brush)
            _color = value
            RaisePropertyChanged("Color")
        End Set
    End Property

    Public ReadOnly Property ToggleWaveCommand As UICommand
        Get
            Return _toggleWaveCommand
        End Get
    End Property

    Public Sub New()
        ' Wraps OnToggleWave in a TrackingRelayCommand built with the two strings shown, then in a
        ' UICommand whose parameter is the Boolean check state.
        _toggleWaveCommand = New UICommand(Of Boolean)(New TrackingRelayCommand(Of Boolean)(AddressOf OnToggleWave, "MeasurementWaveViewModel", "ToggleWave"), "", "Toggle Wave", True)
    End Sub

    ''' <summary>
    ''' A checked state means hidden; Hidden keeps the trace's layout space, unlike Collapsed. The
    ''' call does nothing while no renderable is set.
    ''' </summary>
    Private Sub OnToggleWave(isChecked As Boolean)
        If _waveGraphRenderable IsNot Nothing Then
            If isChecked Then
                _waveGraphRenderable.Visibility = Visibility.Hidden
            Else
                _waveGraphRenderable.Visibility = Visibility.Visible
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rejects Nothing with ArgumentNullException. The toggle command is not copied; it stays bound
    ''' to this instance and acts on whichever renderable was copied in last.
    ''' </summary>
    Public Sub UpdateTo(newValue As MeasurementItemAndColor)
        If newValue Is Nothing Then
            Throw New ArgumentNullException("newValue")
        End If

        WaveGraphRenderable = newValue.WaveGraphRenderable
        WaveMeasurementItem = newValue.WaveMeasurementItem
        ResultMeasurementItem = newValue.ResultMeasurementItem
        Color = newValue.Color
    End Sub
End Class
End Namespace
