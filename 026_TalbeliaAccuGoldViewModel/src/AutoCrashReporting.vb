' Reports unhandled exceptions to Sentry from three sources: the WPF dispatcher of the given
' application, the current AppDomain, and unobserved task exceptions. Init keeps one shared
' instance. Its constructor initializes Sentry with the DSN from settings before subscribing the
' handlers, so no capture call runs before setup. A flag keeps the subscriptions from being added
' or removed twice.
Imports System.Windows
Imports System.Windows.Threading
Imports Obdedex.BuildingBlocks.Telemetry.Sentry

Public Class AutoCrashReporting
    Private _application As System.Windows.Application
    Private _handlersAttached As Boolean

    Private Shared _instance As AutoCrashReporting
    Public Shared ReadOnly Property Current As AutoCrashReporting
        Get
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Creates the shared instance on the first call only. Later calls, even with another
    ''' application, are ignored, so Current keeps returning the first instance. Before any call,
    ''' Current is Nothing.
    ''' </summary>
    Public Shared Sub Init(application As System.Windows.Application)
        If _instance Is Nothing Then
            _instance = New AutoCrashReporting(application)
        End If
    End Sub

    Public Sub New(application As System.Windows.Application)
        _application = application
        _handlersAttached = False

        'Set default options of sentry
        SentryWrapper.Initialize(My.Settings.SentryDsn)

        AttachHandlers()
    End Sub

    Private Sub AttachHandlers()
        If Not _handlersAttached Then
            AddHandler _application.DispatcherUnhandledException, AddressOf Sentry_DispatcherUnhandledException
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf Sentry_UnhandledException
            AddHandler TaskScheduler.UnobservedTaskException, AddressOf Sentry_UnobservedTaskException
            _handlersAttached = True
        End If
    End Sub

    Private Sub RemoveHandlers()
        If _handlersAttached Then
            RemoveHandler _application.DispatcherUnhandledException, AddressOf Sentry_DispatcherUnhandledException
            RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf Sentry_UnhandledException
            RemoveHandler TaskScheduler.UnobservedTaskException, AddressOf Sentry_UnobservedTaskException
            _handlersAttached = False
        End If
    End Sub

    ''' <summary>
    ''' Each handler wraps the capture in an empty Catch, so a failure while reporting raises no new
    ''' exception from inside an exception handler. e.Handled is left as it is, so the exception
    ''' keeps its normal outcome.
    ''' </summary>
    Private Sub Sentry_DispatcherUnhandledException(sender As Object, e As DispatcherUnhandledExceptionEventArgs)
        Try
            Dim ex = e.Exception
            If ex IsNot Nothing Then
                Sentry.SentrySdk.CaptureException(ex)
            End If
        Catch
        End Try
    End Sub

    Private Sub Sentry_UnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
        Try
            ' ExceptionObject is typed Object and need not be an Exception; the TryCast skips
            ' anything else.
            Dim ex = TryCast(e.ExceptionObject, Exception)
            If ex IsNot Nothing Then
                Sentry.SentrySdk.CaptureException(ex)
            End If
        Catch
        End Try
    End Sub

    Private Sub Sentry_UnobservedTaskException(sender As Object, e As UnobservedTaskExceptionEventArgs)
        Try
            Dim ex = e.Exception
            If ex IsNot Nothing Then
                Sentry.SentrySdk.CaptureException(ex)
            End If
        Catch
        End Try
    End Sub
End Class
