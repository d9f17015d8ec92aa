Imports System.Windows
Imports System.Windows.Media
Imports Obdedex.MeasurementFramework.Formats.Rendering
Imports Obdedex.MeasurementFramework.Measurement
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command

Namespace WaveTab
''' <summary>
''' Pairs a wave item and its result item with the brush used for the cursor legend. Every property
''' change is announced for binding.
''' </summary>
Public Class MeasurementItemAndColor
    Inherits ViewModelBase

    ''' <summary>
    ''' The wave graph to be drawn. Null if there is no wave graph to display
    ''' </summary>
    ''' <remarks></remarks>
    Public Property WaveGraphRenderable As IGraphRenderable
        Set(value As IGraphRenderable)
            ' VB names are case-insensitive, so this is the _waveGraphRenderable field declared
            ' below.
            _WaveGraphRenderable = value
            RaisePropertyChanged("WaveGraphRenderable")
        End Set
        Get
            Return _WaveGraphRenderable
        End Get
    End Property
    Private _waveGraphRenderable As IGraphRenderable


    ''' <summary>
    ''' An algorithm translating and aggregating wave values of the current selected Waveform, providing Results ready to be displayed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property WaveMeasurementItem As MeasurementItem
        Set(value As MeasurementItem)
            ' This is the same field as _waveMesurementItem below; both spellings refer to one
            ' field.
            _WaveMesurementItem = value
            RaisePropertyChanged("WaveMeasurementItem")
        End Set
        Get
            Return _WaveMesurementItem
        End Get
    End Property
    Private _waveMesurementItem As MeasurementItem

    Public Property ResultMeasurementItem As MeasurementItem
        Set(value As MeasurementItem)
            _ResultMeasurementItem = value
            RaisePropertyChanged("ResultMeasurementItem")
        End Set
        Get
            Return _ResultMeasurementItem
        End Get
    End Property
    Private _resultMeasurementItem As MeasurementItem
    ''' <summary>
    ''' The color of the wavegraph
    ''' </summary>
    ''' <remarks>May not be "Nothing"</remarks>
    Public Property Color As Brush
        Set(value As Brush)
            _Color = value
            RaisePropertyChanged("Color")
        End Set
        Get
            Return _Color
        End Get
    End Property
    Private _color As Brush

    ''' <summary> 
    '''  Toggles the ability for the wavegraph to be seen from the live graph legend
    ''' </summary>
    ''' <value>An instance of the ToggleWave Ui Command</value>
    ''' <returns></returns>
    ''' <remarks>Not Nothing</remarks>
    Public ReadOnly Property ToggleWaveCommand() As UICommand
        Get
            Return _toggleWaveCommand
        End Get
    End Property
    Private _toggleWaveCommand As UICommand

    ''' <summary>
    ''' Builds a standard instance of the MeasurementItemAndColor class
    ''' </summary>
    Public Sub New()
        Dim tempcommand As New RelayCommand(Of Boolean)(AddressOf OnToggleWave)

        ' The command is created once here, and UpdateTo never replaces it.
        _toggleWaveCommand = New UICommand(Of Boolean)(tempcommand, "", "Toggle Wave", True)

    End Sub

    ''' <summary>
    ''' Toggles the visibility of this items waveGraph from the live graph legend
    ''' </summary>
    Private Sub OnToggleWave(isChecked As Boolean)
        If Not _waveGraphRenderable Is Nothing Then
            ' A checked toggle hides the graph and an unchecked one shows it. With no renderable
            ' the toggle does nothing.
            If isChecked Then
                _waveGraphRenderable.Visibility = Visibility.Hidden
            Else
                _waveGraphRenderable.Visibility = Visibility.Visible
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overrides the values of this item with those from another item
    ''' </summary>
    ''' <param name="newValue">An Instance of the item holding the values to override this items values with</param>
    ''' <remarks>newValue must not be null</remarks>
    Public Sub UpdateTo(newValue As MeasurementItemAndColor)
        If newValue Is Nothing Then
            Throw New ArgumentNullException("newValue")
        End If
        ' Each assignment raises its own change notification.
        WaveGraphRenderable = newValue.WaveGraphRenderable
        WaveMeasurementItem = newValue.WaveMeasurementItem
        ResultMeasurementItem = newValue.ResultMeasurementItem
        Color = newValue.Color
    End Sub
End Class
End Namespace
