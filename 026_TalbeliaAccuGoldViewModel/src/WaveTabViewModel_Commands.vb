' Creates and runs the wave tab's view commands: zoom in and out, reset view, an automatic ROI
' near the end of the signal, fitting the view to the ROI, and virtual measurement extraction.
' InitCommands must run before the command properties are read, which the constructor ensures.
' Zoom, reset and auto-ROI are enabled only while waves exist, and fitting to the ROI needs a set
' ROI of nonzero width. Times in seconds are converted to pixel points for the ROI behavior and
' passed as seconds to the graph viewport.
Imports System.Windows
Imports GalaSoft.MvvmLight.Command
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Formats.Rendering
Imports Obdedex.MeasurementFramework.Formats.Rendering.ROI
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.Devices
Imports Obdedex.MeasurementFramework.Types


Partial Public Class WaveTabViewModel
    Inherits WaveViewModelBase

    Private _zoomInUICommand As UICommand
    Private _zoomOutUICommand As UICommand
    Private _resetViewUICommand As UICommand
    Private _setAutoRoiUICommand As UICommand
    Private _setViewToRoiUICommand As UICommand

    Public ReadOnly Property ZoomInUICommand As UICommand
        Get
            Return _zoomInUICommand
        End Get
    End Property

    Public ReadOnly Property ZoomOutUICommand As UICommand
        Get
            Return _zoomOutUICommand
        End Get
    End Property

    Public ReadOnly Property ResetViewUICommand As UICommand
        Get
            Return _resetViewUICommand
        End Get
    End Property

    Public ReadOnly Property SetAutoRoiUICommand As UICommand
        Get
            Return _setAutoRoiUICommand
        End Get
    End Property

    Public ReadOnly Property SetViewToRoiUICommand As UICommand
        Get
            Return _setViewToRoiUICommand
        End Get
    End Property

    ''' <summary>
    ''' Zoom, reset and auto-ROI share the same HasWaves check, while extraction takes its start and
    ''' end times as a two-item parameter list.
    ''' </summary>
    Private Sub InitCommands()
        _zoomInUICommand = New UICommand(New RelayCommand(AddressOf OnZoomIn, Function() CanZoom()), String.Empty, My.Resources.ViewModelResources.CommandTooltipWaveZoomIn, True)


        _zoomOutUICommand = New UICommand(New RelayCommand(AddressOf OnZoomOut, Function() CanZoom()), String.Empty, My.Resources.ViewModelResources.CommandTooltipWaveZoomOut, True)

        _resetViewUICommand = New UICommand(New RelayCommand(AddressOf OnResetView, Function() CanZoom()), String.Empty, My.Resources.ViewModelResources.CommandTooltipWaveZoomReset, True)

        _setAutoRoiUICommand =
            New UICommand(New RelayCommand(AddressOf OnSetRoiToLast15Percent, Function() CanSetRoi()),
                          String.Empty, My.Resources.ViewModelResources.CommandTooltipSetAutoRoi, True)

        _setViewToRoiUICommand =
            New UICommand(New RelayCommand(AddressOf OnSetViewToRoi, Function() CanSetViewToRoi()),
                          String.Empty, My.Resources.ViewModelResources.CommandTooltipSetViewToRoi, True)

        _extractVirtualMeasurementCommand = New RelayCommand(Of List(Of Object))(AddressOf OnExtractVirtualMeasurement,
                                                                                 AddressOf CanExecuteVirtualMeasurement)
    End Sub

    Private Sub OnZoomIn()
        If RenderedWaves Is Nothing Then
            Return
        End If
        ' The zoom-in factor 1.1 and the zoom-out factor 0.8 are not reciprocal, so one zoom in
        ' followed by one zoom out does not return to the starting view.
        WaveTarget.GraphTransforms.ZoomCentered(1, 1.1)
    End Sub

    Private Sub OnZoomOut()
        If RenderedWaves Is Nothing Then
            Return
        End If
        WaveTarget.GraphTransforms.ZoomCentered(1, 0.8)
    End Sub

    Private Sub OnResetView()
        If RenderedWaves Is Nothing Then
            Return
        End If
        SetViewPortToMainSignal()
    End Sub

    Private Function CanZoom() As Boolean
        Return HasWaves
    End Function

    ''' <summary>
    ''' The ROI runs from the end of the first 85% of the signal to 5 ms before the stop trigger;
    ''' the old ROI is cleared first, and then the viewport is moved.
    ''' </summary>
    Private Sub OnSetRoiToLast15Percent()
        If RenderedWaves Is Nothing Then
            Return
        End If
        Dim startPoint = GetLast15PercentStartPoint()
        Dim endPoint = GetSignalEndPointMinus5Ms()
        RoiBehavior.ClearRoiCommand.Execute(Me)
        RoiBehavior.SetRoiCommand.Execute(New Tuple(Of Windows.Point, Windows.Point)(startPoint, endPoint))
        SetViewPortToLast15Percent()
    End Sub

    ''' <summary>
    ''' Pads the ROI by 10% of its length on each side; e.g. an ROI from 2 s to 4 s shows 1.8 s to
    ''' 4.2 s.
    ''' </summary>
    Private Sub OnSetViewToRoi()
        If Not CanSetViewToRoi() Then
            Return
        End If
        Dim roiDurationSeconds = _roiBehavior.RoiEndTime - _roiBehavior.RoiStartTime
        Dim startTime = _roiBehavior.RoiStartTime - roiDurationSeconds*0.1
        Dim endTime = _roiBehavior.RoiEndTime + roiDurationSeconds*0.1
        WaveTarget.GraphTransforms.SetViewPort(startTime, endTime, 0, 1000000000)
    End Sub

    ''' <summary>
    ''' A zero-width ROI is rejected because padding by 10% of zero would produce an empty viewport.
    ''' </summary>
    Private Function CanSetViewToRoi() As Boolean
        If _roiBehavior IsNot Nothing AndAlso _roiBehavior.IsRoiPortSet AndAlso
           _roiBehavior.RoiEndTime <> _roiBehavior.RoiStartTime Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The view shows a range from half the duration to 5% past its end; e.g. a 10 s signal shows 5
    ''' s to 10.5 s.
    ''' </summary>
    Private Sub SetViewPortToLast15Percent()
        Dim startTime As Double = DurationSeconds*0.5
        Dim endTime As Double = DurationSeconds + DurationSeconds*0.05
        WaveTarget.GraphTransforms.SetViewPort(startTime, endTime, 0, 1000000000)
    End Sub

    ''' <summary>
    ''' The ROI command takes pixel points, so the evaluated time is converted to a
    ''' device-independent X with Y fixed at 0.
    ''' </summary>
    Private Function GetLast15PercentStartPoint() As Windows.Point
        Dim currentMeasurement = Me.WaveTarget.CurrentMeasurement
        Dim startTime = New SignalTimeEvaluator(currentMeasurement).GetSignalFirstXPercentEndTime(0.85)
        Return New Point(WaveTarget.ConvertTimeToDeviceIndependentPixel(CDbl(startTime)), 0)
    End Function

    Private Function GetSignalEndPointMinus5Ms() As Point
        Dim currentMeasurement = Me.WaveTarget.CurrentMeasurement
        Dim endTime = New SignalTimeEvaluator(currentMeasurement).GetSignalStopTriggerTime() - 0.005
        Return New Point(WaveTarget.ConvertTimeToDeviceIndependentPixel(endTime), 0)
    End Function

    Private Function CanSetRoi() As Boolean
        Return HasWaves
    End Function
End Class
