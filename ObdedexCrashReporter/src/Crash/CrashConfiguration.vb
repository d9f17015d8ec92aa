Imports System.IO

Namespace Crash
    Public Class CrashConfiguration
        Public Property RecipientInformation As New RecipientInformation()

        ''' <summary>
        ''' Also report exceptions of tasks nobody observed.
        ''' </summary>
        Public Property WatchUnhandledTaskExceptions As Boolean

        ''' <summary>
        ''' Where reports are written.
        ''' </summary>
        Public Property ReportDirectory As String

        ''' <summary>
        ''' Ask the user whether to write the support e-mail for a report. Off, the report is only
        ''' written.
        ''' </summary>
        Public Property OfferReport As Boolean = True

        ''' <summary>
        ''' Reports go to &lt;LocalApplicationData&gt;\Obdedex\CrashReports; the user is asked.
        ''' </summary>
        Public Shared Function GetStandardConfiguration() As CrashConfiguration
            Return New CrashConfiguration() With {
                .ReportDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Obdedex", "CrashReports")}
        End Function
    End Class
End Namespace
