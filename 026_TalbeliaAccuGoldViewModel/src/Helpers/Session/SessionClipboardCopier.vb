' Copies a measurement session to the clipboard as tab-separated text. Copy first decides the
' columns by building identifier triples from the viewing profile and the session. It then turns
' the session into a table of strings for those columns using the current thread culture and
' flattens that table into text. Finally it writes the text to the clipboard, reporting success
' with a toast and failure with a message box.
Imports System.Collections.ObjectModel
Imports System.Text
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Types
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast

Namespace Helpers.Session
Public NotInheritable Class SessionClipboardCopier

    Private Sub New()
    End Sub

    Public Shared Sub Copy(session As MeasurementSession, profile As ViewingProfile)
        Dim exportTriples = BuildExportTriples(session, profile)
        Dim exportText = BuildExportText(session, exportTriples)
        ClipboardExport(exportText)
    End Sub

    Private Shared Function BuildExportTriples(session As MeasurementSession, profile As ViewingProfile) As List(Of MeasurementItemIdentifierTriple)
        Dim builder = New ListTripleBuilder(profile, session.Measurements.Items)
        builder.IncludeHierarchicalIndex()
        builder.IncludeStartTimeTriple()
        builder.IncludeTriplesFromProfile()
        builder.IncludeTriplesFromSession()
        builder.IncludeCommentTriple()
        ' Duplicates are purged only after every source has been added, so a column named by both
        ' the profile and the session appears once.
        builder.PurgeTripleDoubles()

        Dim exportTriples = builder.Triples.ToList()
        ' Added after the purge, so the error-message column always comes last.
        exportTriples.Add(New MeasurementItemIdentifierTriple(ItemTypes.ErrorMessage, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice))
        Return exportTriples
    End Function

    Private Shared Function BuildExportText(session As MeasurementSession, exportTriples As List(Of MeasurementItemIdentifierTriple)) As String
        Dim table = New SessionToStringTable(session.Measurements.Items, exportTriples)
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture 'in the Clipboard we place numbers with the requested culture/userculture
        Dim seperator = vbTab
        Return ConvertTableToString(table.Convert(True, culture), seperator)
    End Function

    Private Shared Sub ClipboardExport(text As String)
        ' Any exception from clearing or setting the clipboard skips the success toast and ends in
        ' the message box below.
        Try
            Dim clipboard As New ClipboardWrapper
            clipboard.Clear()
            clipboard.SetText(text)
            Dim toast As New ToastSuccess(My.Resources.ViewModelResources.MessageExportToClipboardSuccess, ToastClosingMode.AutoHide()) With {
                .AutoHideTimeoutInMilliSeconds = 3000
            }
            Dim message = New ShowToastMessage(toast)
            Messenger.Default.Send(message)
        Catch e As Exception
            MsgBox(My.Resources.ViewModelResources.PasteFailedDialogBody, vbExclamation, My.Resources.ViewModelResources.PasteFailedDialogTitle)
        End Try
    End Sub

    Private Shared Function ConvertTableToString(table As Collection(Of Collection(Of String)), separator As String) As String
        Dim sb As New StringBuilder()
        For Each row In table
            ' Every cell, including the last, is followed by the separator, and each row ends with
            ' a newline: the row a, b becomes a, tab, b, tab, newline.
            For Each cell As String In row
                Dim clipboardCell As String = FormatFieldForClipboard(cell)
                sb.Append(clipboardCell)
                sb.Append(separator)
            Next
            sb.AppendLine()
        Next
        Return sb.ToString()
    End Function

    Private Shared Function FormatFieldForClipboard([field] As String) As String
        If [field].Contains(vbCrLf) Or [field].Contains(vbTab) Or [field].Contains(ControlChars.Cr) Or [field].Contains(ControlChars.Lf) Then
            ' The CRLF pair is replaced first so it becomes one space rather than two; for example
            ' x CRLF y TAB z becomes "x y z", which keeps each cell on one row and in one column.
            Return [field].Replace(vbCrLf, " ").Replace(ControlChars.Cr, " ").Replace(ControlChars.Lf, " ").Replace(vbTab, " ")
        Else
            Return [field]
        End If
    End Function
End Class
End Namespace
