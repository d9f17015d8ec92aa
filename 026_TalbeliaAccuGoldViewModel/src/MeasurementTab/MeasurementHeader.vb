' Keeps four display strings for the header of the currently selected measurement: its position as
' "index/total", its date, its time and its calibration title. Update reads the selected
' measurement from the model, refreshes each string through the framework's converters, then drops
' the reference, so nothing is held between refreshes. Update runs once on construction and again
' whenever the model raises a selection change or a selection-state change. Both events are wired
' through the WithEvents field.
Imports Obdedex.MeasurementFramework.Converters
Namespace MeasurementTab
Public NotInheritable Class MeasurementHeader : Inherits GalaSoft.MvvmLight.ViewModelBase
    Private _xOfY As String
    Private _date As String
    Private _time As String
    Private _calibration As String
    Private WithEvents _model As Model
    Private _measurement As Obdedex.MeasurementFramework.Measurement.SingleMeasurement

    Private ReadOnly _dateConverter As MeasurementToDateString = New MeasurementToDateString
    Private ReadOnly _timeConverter As MeasurementToTimeString = New MeasurementToTimeString
    Private ReadOnly _calibrationConverter As MeasurementToCalibrationTitle = New MeasurementToCalibrationTitle

    Public Property XofY As String
        Get
            Return _xOfY
        End Get
        Private Set(value As String)
            ' In VB, string equality treats Nothing and an empty string as equal, so switching
            ' between them raises no PropertyChanged. The same guard in every setter means equal
            ' values never notify.
            If value = _xOfY Then
                Return
            End If
            _xOfY = value
            RaisePropertyChanged("XofY")
        End Set
    End Property

    Public Property [Date] As String
        Get
            Return _date
        End Get
        Private Set(value As String)
            If value = _date Then
                Return
            End If
            _date = value
            RaisePropertyChanged("Date")
        End Set
    End Property

    Public Property Time As String
        Get
            Return _time
        End Get
        Set(value As String)
            If value = _time Then
                Return
            End If
            _time = value
            RaisePropertyChanged("Time")
        End Set
    End Property

    Public Property Calibration As String
        Get
            Return _calibration
        End Get
        Set(value As String)
            If value = _calibration Then
                Return
            End If
            _calibration = value
            RaisePropertyChanged("Calibration")
        End Set
    End Property

    Public Sub New(model As Model)
        ' _model must be assigned before Update, which reads the selection through it. Assigning
        ' the WithEvents field also attaches the two Handles methods below.
        _model = model
        Update()
    End Sub

    ''' <summary>
    ''' GetMeasurement must come first and ReleaseMeasurement last. The four update steps read
    ''' _measurement and would all see Nothing outside this bracket.
    ''' </summary>
    Private Sub Update()
        GetMeasurement()
        UpdateXofY()
        UpdateDate()
        UpdateTime()
        UpdateCalibration()
        ReleaseMeasurement()
    End Sub

    Private Sub GetMeasurement()
        _measurement = _model.Pair.Measurement
    End Sub

    Private Sub UpdateXofY()
        Dim newXofY = TryUpdateXofY()
        XofY = newXofY
    End Sub

    ''' <summary>
    ''' Index is zero-based, so the first of five measurements shows "1/5". With no selection, or if
    ''' reading the index or count throws, the text is empty.
    ''' </summary>
    Private Function TryUpdateXofY() As String
        Try
            If _measurement IsNot Nothing Then
                Dim index = _measurement.Index + 1
                Dim total = _model.Session.Measurements.Items.Count
                Return String.Format("{0}/{1}", index, total)
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Sub UpdateDate()
        ' The converters get no target type, parameter or culture, and they receive _measurement
        ' even when it is Nothing. Their result is cast with CStr.
        [Date] = CStr(_dateConverter.Convert(_measurement, Nothing, Nothing, Nothing))
    End Sub

    Private Sub UpdateTime()
        Time = CStr(_timeConverter.Convert(_measurement, Nothing, Nothing, Nothing))
    End Sub

    Private Sub UpdateCalibration()
        Calibration = CStr(_calibrationConverter.Convert(_measurement, Nothing, Nothing, Nothing))
    End Sub

    ''' <summary>
    ''' Clearing the field keeps no measurement alive in the header, and every Update starts from
    ''' the model's current selection.
    ''' </summary>
    Private Sub ReleaseMeasurement()
        _measurement = Nothing
    End Sub

    Private Sub ModelSelectedMeasurementChanged(sender As Object, e As SingleMeasurementEventArgs) Handles _model.SelectedMeasurementChanged
        Update()
    End Sub

    ''' <summary>
    ''' Handled the same way as a selection change: the whole header is recomputed.
    ''' </summary>
    Private Sub ModelSelectedMeasurementStateChanged(sender As Object, e As SingleMeasurementEventArgs) Handles _model.SelectedMeasurementStateChanged
        Update()
    End Sub
End Class
End Namespace
