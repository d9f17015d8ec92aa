' Lets the user pick a session file and appends its measurements to the current session.
' ImportSession shows the open dialog, then loads the file on a worker thread, reading .agx files
' with the Yukon loader and others with MeasurementSession.Open. It upgrades the loaded session,
' merges it into the existing one and rebuilds the hierarchical indices. A cancelled dialog
' returns the old session unchanged apart from the index rebuild, while load failures are logged
' and rethrown as SessionLoaderException.
Imports System.IO
Imports System.Threading.Tasks
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.YukonAdapters
Imports Talbelia.Devices.CommonTypes.ItemTypesUpgrader

Namespace Helpers.Session
Public NotInheritable Class SessionImporter

    Private Sub New()
    End Sub

    Private Shared ReadOnly _log As New Logger("ViewModel.Helpers.SessionImporter")

    Private Shared Function IsYukonSession(fileName As String) As Boolean
        ' The extension match is case-insensitive. Any other extension is opened with
        ' MeasurementSession.Open.
        Return String.Equals(Path.GetExtension(fileName), ".agx", StringComparison.OrdinalIgnoreCase)
    End Function
    Private Shared Function LoadYukonSession(fileName As String) As MeasurementSession
        Dim loader = New YukonSessionLoader
        Return loader.Load(fileName)
    End Function

    Private Shared Function GetImportSessionFileName() As String
        Dim ofd As New Microsoft.Win32.OpenFileDialog With {
            .Filter = My.Resources.ViewModelResources.OpenSessionDialogFilter,
            .Title = My.Resources.ViewModelResources.ImportSessionDialogTitle
        }
        Dim result = ofd.ShowDialog
        ' ShowDialog returns a nullable Boolean; both Nothing and False count as cancellation and
        ' are signalled by this exception, which ImportSession catches.
        If result Is Nothing OrElse result = False Then
            Throw New OperationCanceledException
        End If
        Return ofd.FileName
    End Function

    ''' <summary>
    ''' Mutates and returns the same oldSession object, appending the imported measurements in their
    ''' order after the existing ones; an empty import leaves it unchanged.
    ''' </summary>
    Private Shared Function ImportSessionIntoCurrentSession(oldSession As MeasurementSession, importSession As MeasurementSession) As MeasurementSession
        For Each measurement As SingleMeasurement In importSession.Measurements.Items
            oldSession.Measurements.Items.Add(measurement)
        Next
        Return oldSession
    End Function

    Private Shared Sub SetWaitCursor()
        Messenger.Default.Send(New ShowWaitCursorMessage)
    End Sub
    Private Shared Sub ResetCursor()
        Messenger.Default.Send(New HideWaitCursorMessage)
    End Sub

    Public Shared Async Function ImportSession(oldSession As MeasurementSession) As Task(Of MeasurementSession)
        Dim fileName As String = ""
        Dim stagingSession = oldSession

        Try
            fileName = GetImportSessionFileName()
            stagingSession = Await TryImportSessionAsync(oldSession, fileName)
        Catch ex1 As OperationCanceledException
            'do nothing, user has cancelled filedialog/settings dialog
        Catch ex2 As Exception
            _log.Warn("Error while importing session", ex2)
            ' fileName is still empty if the failure came before a file was chosen.
            Throw New SessionLoaderException("Error while importing session", fileName, ex2)
        Finally
            ' Sends the hide message on every path, including a cancel that happened before the
            ' wait cursor was requested.
            ResetCursor()
        End Try

        ' Runs on success and on cancel, over either the merged session or the unchanged one.
        HierarchicalIndexBuilder.BuildHierarchicalIndices(stagingSession.Measurements)

        Return stagingSession
    End Function

    Private Shared Async Function TryImportSessionAsync(oldSession As MeasurementSession, filename As String) As Task(Of MeasurementSession)
        ' The wait cursor is requested only after a file has been chosen.
        SetWaitCursor()
        Dim importSession = Await ImportSessionAsync(filename)
        ' The merge happens after the await, outside the Task.Run delegate.
        Return ImportSessionIntoCurrentSession(oldSession, importSession)
    End Function

    Private Shared Async Function ImportSessionAsync(fileName As String) As Task(Of MeasurementSession)
        Return Await Task.Run(Function()
                                  Dim sessionContent As MeasurementSession
                                  If IsYukonSession(fileName) Then
                                      sessionContent = LoadYukonSession(fileName)
                                  Else
                                      sessionContent = MeasurementSession.Open(fileName)
                                  End If
                                  ' Both formats pass through UpgradeSession before being merged.
                                  Return UpgradeSession(sessionContent)
                              End Function)
    End Function

End Class
End Namespace
