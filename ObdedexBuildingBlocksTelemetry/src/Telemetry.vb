Imports System.Globalization
Imports System.Reflection

''' <summary>
''' The process-wide telemetry: Init gives it the service that sends, Current is what the program
''' calls. The chosen level is kept between runs and handed to the service at Init.
''' </summary>
Public Class Telemetry
    Implements ITelemetry

    Private Shared _current As ITelemetry
    Private ReadOnly _api As ITelemetryServiceApi
    Private ReadOnly _settings As IHoldTelemetrySettings
    Private ReadOnly _currentVersion As String
    Private _isFirstLaunchAfterUpdate As Boolean?

    ''' <summary>
    ''' Nothing until Init is called.
    ''' </summary>
    Public Shared ReadOnly Property Current As ITelemetry
        Get
            Return _current
        End Get
    End Property

    Public Shared Sub Init(api As ITelemetryServiceApi)
        Dim app = If(Assembly.GetEntryAssembly(), Assembly.GetExecutingAssembly())
        _current = New Telemetry(api, New TelemetrySettings(), app.GetName().Version.ToString())
    End Sub

    Friend Sub New(api As ITelemetryServiceApi, settings As IHoldTelemetrySettings, currentVersion As String)
        _api = api
        _settings = settings
        _currentVersion = currentVersion
        _api.SetAnalyticsLevel(_settings.AnalyticsLevel)
    End Sub

    Public Sub Start(appSecret As String) Implements ITelemetryServiceApi.Start
        _api.Start(appSecret)
    End Sub

    Public Sub TrackEvent(name As String) Implements ITelemetryServiceApi.TrackEvent
        _api.TrackEvent(name)
    End Sub

    Public Sub TrackEvent(name As String, payload As Dictionary(Of String, String)) Implements ITelemetryServiceApi.TrackEvent
        _api.TrackEvent(name, payload)
    End Sub

    ''' <summary>
    ''' Sent as the event named by the category, with the name as key and the action as value.
    ''' </summary>
    Public Sub TrackEvent(category As String, name As String, action As String) Implements ITelemetry.TrackEvent
        _api.TrackEvent(category, New Dictionary(Of String, String) From {{name, action}})
    End Sub

    Public Sub SetAnalyticsLevel(level As TelemetryLevel) Implements ITelemetryServiceApi.SetAnalyticsLevel
        _api.SetAnalyticsLevel(level)
        _settings.AnalyticsLevel = level
        _settings.Save()
    End Sub

    Public Function GetAnalyticsLevel() As TelemetryLevel Implements ITelemetryServiceApi.GetAnalyticsLevel
        Return _api.GetAnalyticsLevel()
    End Function

    ''' <summary>
    ''' True when the program last ran in another version. The first call records this version,
    ''' later calls in the same run give the same answer. A first run ever is no update.
    ''' </summary>
    Public Function IsFirstLaunchAfterUpdate() As Boolean Implements ITelemetry.IsFirstLaunchAfterUpdate
        If Not _isFirstLaunchAfterUpdate.HasValue Then
            Dim lastVersion = _settings.LastLaunchedVersion
            _isFirstLaunchAfterUpdate = Not String.IsNullOrEmpty(lastVersion) AndAlso lastVersion <> _currentVersion
            If lastVersion <> _currentVersion Then
                _settings.LastLaunchedVersion = _currentVersion
                _settings.Save()
            End If
        End If
        Return _isFirstLaunchAfterUpdate.Value
    End Function

    Private Shared ReadOnly ElapsedSecondsBounds As Double() = {1, 2, 5, 10, 30, 60, 300}

    Public Shared Function TranslateElapsedSecondsForTracking(stopwatch As Stopwatch) As String
        Return TranslateElapsedSecondsForTracking(stopwatch.Elapsed.TotalSeconds)
    End Function

    ''' <summary>
    ''' Sends a range, not the exact time: 3.2 gives "2-5 s", 0.4 gives "0-1 s", 400 gives "300+ s".
    ''' </summary>
    Public Shared Function TranslateElapsedSecondsForTracking(elapsedSeconds As Double) As String
        Dim lower As Double = 0
        For Each upper In ElapsedSecondsBounds
            If elapsedSeconds < upper Then
                Return String.Format(CultureInfo.InvariantCulture, "{0}-{1} s", lower, upper)
            End If
            lower = upper
        Next
        Return String.Format(CultureInfo.InvariantCulture, "{0}+ s", lower)
    End Function
End Class
