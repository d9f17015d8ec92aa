Namespace Crash
    Public Class CrashConfiguration
        Public Property RecipientInformation As New RecipientInformation()

        ''' <summary>
        ''' Also report exceptions of tasks nobody observed.
        ''' </summary>
        Public Property WatchUnhandledTaskExceptions As Boolean

        ''' <summary>
        ''' Reports go to &lt;LocalApplicationData&gt;\Obdedex\CrashReports; the user is asked.
        ''' </summary>
        Public Shared Function GetStandardConfiguration() As CrashConfiguration
            Return New CrashConfiguration()
        End Function
    End Class
End Namespace
