' Turns one measurement into display strings for a header, all set once in the constructor. The
' title comes from TitleBuilder. Each other field goes through its own converter, called in code
' with the current culture. The session count is requested by sending a message on the default
' messenger that carries SetSessionCount as its reply callback. The visibility flags come from
' these strings: calibration shows only when the profile descriptor is empty, and the descriptor
' shows otherwise.
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Converters
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging

Namespace Header
    Public Class MeasurementHeader
        Inherits HeaderBase

        ''' <summary>
        ''' Converters are used directly in code rather than in bindings, one instance per header.
        ''' </summary>
        Private ReadOnly _errorMessageConverter As New MeasurementToErrorMessage
        Private _isErroVisible As Boolean
        Private _errorText As String
        Private _date As String
        Private _time As String
        Private _calibration As String
        Private _measurementProfile As String
        Private _measurementProfileDescriptor As String
        Private _duration As String
        Private _sessionCount As String
        Private ReadOnly _dateConverter As New MeasurementToDateString()
        Private ReadOnly _timeConverter As New MeasurementToTimeString()
        Private ReadOnly _calibrationConverter As New MeasurementToCalibrationTitle()
        Private ReadOnly _durationConverter As New MeasurementToDurationString()
        Private ReadOnly _measurementProfileConverter As New MeasurementToMeasurementProfileDescriptor()
        Private ReadOnly _measurementProfileDescriptorConverter As New MeasurementToMeasurementProfileLongDescriptor()

        Private _showCommentPaneCommand As RelayCommand

#Region "Properties"

        Public ReadOnly Property IsErrorVisible As Boolean
            Get
                Return _isErroVisible
            End Get
        End Property

        Public ReadOnly Property ErrorText As String
            Get
                Return _errorText
            End Get
        End Property

        ''' <summary>
        ''' This and the other field setters raise no change notification, so views see the values
        ''' as they were when they first read them.
        ''' </summary>
        Public Property [Date] As String
            Get
                Return _date
            End Get
            Private Set(value As String)
                _date = value
            End Set
        End Property

        Public Property Time As String
            Get
                Return _time
            End Get
            Set(value As String)
                _time = value
            End Set
        End Property

        Public ReadOnly Property DateAndTime As String
            Get
                ' Combines only when both parts are non-empty; for example, date "a" and time "b"
                ' give "a - b", while an empty time gives "".
                If Not String.IsNullOrEmpty([Date]) AndAlso Not String.IsNullOrEmpty(Time) Then
                    Return _date & " - " & _time
                Else
                    Return ""
                End If
            End Get
        End Property

        Public Property Calibration As String
            Get
                Return _calibration
            End Get
            Set(value As String)
                _calibration = value
            End Set
        End Property

        Public ReadOnly Property IsCalibrationVisible As Boolean
            Get
                ' Calibration and profile descriptor are mutually exclusive: an empty or null
                ' descriptor shows calibration.
                Return String.IsNullOrEmpty(MeasurementProfileDescriptor)
            End Get
        End Property

        Public ReadOnly Property IsMeasurementProfileDescriptorVisible As Boolean
            Get
                Return Not IsCalibrationVisible
            End Get
        End Property

        Public Property MeasurementProfile As String
            Get
                Return _measurementProfile
            End Get
            Set(value As String)
                _measurementProfile = value
            End Set
        End Property


        Public ReadOnly Property IsMeasurementProfileVisible As Boolean
            Get
                Return Not String.IsNullOrEmpty(MeasurementProfile)
            End Get
        End Property

        Public ReadOnly Property MeasurementProfileDescriptor As String
            Get
                Return _measurementProfileDescriptor
            End Get
        End Property

        Public Property Duration As String
            Get
                Return _duration
            End Get
            Set(value As String)
                _duration = value
            End Set
        End Property
        Public Property SessionCount As String
            Get
                Return _sessionCount
            End Get
            Private Set(value As String)
                _sessionCount = value
            End Set
        End Property

#End Region

#Region "Commands"
        Public ReadOnly Property ShowCommentPaneCommand As RelayCommand
            Get
                Return _showCommentPaneCommand
            End Get
        End Property
#End Region

#Region "Public"
        Public Sub New(measurement As SingleMeasurement)
            MyBase.New(TitleBuilder.BuildTitle(measurement))
            ' Only UpdateError checks for a null measurement itself; the converter calls below
            ' receive the measurement as given, including Nothing.
            UpdateError(measurement)
            UpdateDate(measurement)
            UpdateTime(measurement)
            UpdateCalibration(measurement)
            UpdateMeasurementProfile(measurement)
            UpdateMeasurementProfileDescriptor(measurement)
            UpdateDuration(measurement)
            ' Runs after the field updates; SessionCount changes only if some recipient invokes
            ' the callback carried by the message.
            UpdateSessionCount()

            InitCommands()
        End Sub

#End Region

#Region "Init Commands"
        Private Sub InitCommands()
            _showCommentPaneCommand = New RelayCommand(AddressOf OnShowCommentPane)
        End Sub

#End Region

#Region "Update Fields"
        Private Sub UpdateError(measurement As SingleMeasurement)
            If measurement IsNot Nothing Then
                _isErroVisible = measurement.MeasurementHealth = MeasurementHealth.Error
                _errorText = _errorMessageConverter.Convert(measurement, Nothing, Nothing, Globalization.CultureInfo.CurrentCulture)
            Else
                _isErroVisible = False
                _errorText = String.Empty
            End If
        End Sub


        Private Sub UpdateDate(measurement As SingleMeasurement)
            [Date] = _dateConverter.Convert(measurement, Nothing, Nothing, Globalization.CultureInfo.CurrentCulture)
        End Sub

        Private Sub UpdateTime(measurement As SingleMeasurement)
            Time = _timeConverter.Convert(measurement, Nothing, Nothing, Globalization.CultureInfo.CurrentCulture)
        End Sub

        Private Sub UpdateCalibration(measurement As SingleMeasurement)
            Calibration = _calibrationConverter.Convert(measurement, Nothing, Nothing, Globalization.CultureInfo.CurrentCulture)
        End Sub

        Private Sub UpdateMeasurementProfile(measurement As SingleMeasurement)
            MeasurementProfile = _measurementProfileConverter.Convert(measurement, Nothing, Nothing, Globalization.CultureInfo.CurrentCulture)
        End Sub

        Private Sub UpdateMeasurementProfileDescriptor(measurement As SingleMeasurement)
            _measurementProfileDescriptor = _measurementProfileDescriptorConverter.Convert(measurement, Nothing, Nothing, Globalization.CultureInfo.CurrentCulture)
            ' IsMeasurementProfileDescriptorVisible is derived from IsCalibrationVisible but gets
            ' no notification of its own.
            RaisePropertyChanged("IsCalibrationVisible")
        End Sub

        Private Sub UpdateDuration(measurement As SingleMeasurement)
            Duration = _durationConverter.Convert(measurement, Nothing, Nothing, Globalization.CultureInfo.CurrentCulture)
        End Sub

        Private Sub UpdateSessionCount()
            ' Cleared first, so the count stays empty when no recipient answers the request.
            _sessionCount = ""
            Dim reply = New GetSessionElementCountMessage(New Action(Of Integer)(AddressOf SetSessionCount))

            Messenger.Default.Send(Of GetSessionElementCountMessage)(reply)
        End Sub

#End Region

#Region "Command Methods"

        Private Sub OnShowCommentPane()
            ' Broadcast on the default messenger with no payload; whichever recipient is
            ' registered shows the pane.
            Messenger.Default.Send(Of ShowCommentPaneMessage)(New ShowCommentPaneMessage())
        End Sub

#End Region

        ''' <summary>
        ''' Callback for the session-count request. It formats the count as a suffix: 5 becomes " /
        ''' 5", and 0 becomes an empty string so no suffix is shown.
        ''' </summary>
        Private Sub SetSessionCount(value As Integer)
            If value = 0 Then
                SessionCount = ""
            Else
                SessionCount = " / " & value
            End If
        End Sub
    End Class
End Namespace
