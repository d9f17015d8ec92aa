' Wraps an application version tracker preset for spreadsheet programs. The constructor sets the
' file extensions to check, one name translation entry with two targets, and the office
' application names to track. The public methods start a synchronous or an asynchronous scan.
Imports Obdedex.BuildingBlocks.Tracking
Imports Obdedex.BuildingBlocks.Tracking.Contract

Namespace Helpers.Tracking

    Public Class SpreadsheetVersionTracker

        Private ReadOnly _appTracker As ApplicationVersionTracker

        Friend Sub New(tracker As ITrackUsage)
            _appTracker = New ApplicationVersionTracker(tracker) With {
                   .FileExtensionsToCheck = {
                       ".ods", ".ots", ".sxc", ".stc", ".sdc",
                       ".xlsx", ".xls", ".xlt", ".xltx", ".xlw"}
               }
            _appTracker.ApplicationNameTranslator.Add(New ApplicationNameTranslationEntry("SCALC",
                New List(Of TranslationTarget) From {
                    New TranslationTarget("OpenOffice", "OPENOFFICE"),
                    New TranslationTarget("LibreOffice", "LIBREOFFICE")
                    }))
            _appTracker.OfficeApplicationNamesToTrack = {"Excel"}
        End Sub


        Public Sub TrackInstalledSpreadsheetApplications()
            _appTracker.TrackInstalledApplications()
        End Sub

        ''' <summary>
        ''' An Async Sub returns to the caller at the first incomplete await, so the caller cannot
        ''' wait for the scan or see whether it failed.
        ''' </summary>
        Public Async Sub TrackInstalledSpreadsheetApplicationsAsync()
            Await _appTracker.TrackInstalledApplicationsAsync()
        End Sub

    End Class
End Namespace
