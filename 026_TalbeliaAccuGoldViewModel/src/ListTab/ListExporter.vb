Imports Obdedex.LogWrapper
Imports System.Text
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.Devices
Imports GalaSoft.MvvmLight.Messaging
Imports System.Threading
Imports System.Globalization
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.Dialogs
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport

Namespace ListTab
''' <summary>
''' Exports a session to Excel or CSV
''' </summary>
Friend Class ListExporter
    Private Shared ReadOnly Log As Logger = New Logger()

    Private _exportTriples As List(Of MeasurementItemIdentifierTriple)

    Private ReadOnly _session As MeasurementSession
    Private _settings As ExportSettings
    Private ReadOnly _profile As ViewingProfile

    Private _separator As String

    Public Sub New(profile As ViewingProfile, session As MeasurementSession)
        Me._profile = profile
        Me._session = session
    End Sub

    Public Sub Export()
        'First ask the user how to export
        Dim m = New ShowExportDialogMessage(Me, Sub(p) _settings = p)
        ' The dialog handler must invoke the callback during Send, because _settings is read right
        ' after and would otherwise still be Nothing.
        Messenger.Default.Send(m)

        ' Cancel returns before any text is built, so FormatField and SendNotification only ever
        ' see clipboard or CSV.
        If _settings.Action = ExportAction.Cancel Then
            Log.Trace("Exit: Cancel")
            Return
        End If

        'Then, export what the user specified
        BuildExportTriples(_settings.ExportSubset)
        ExportToTarget()

        'At last, send a success message.
        SendNotification()
    End Sub

    ''' <summary>
    ''' Sends a toast to the user.
    ''' </summary>
    Private Sub SendNotification()
        Dim notificationString = ""
        Select Case _settings.Action
            Case ExportAction.CopyToClipboard
                notificationString = My.Resources.ViewModelResources.MessageExportToClipboardSuccess

            Case ExportAction.WriteToCsv
                notificationString = My.Resources.ViewModelResources.MessageExportToCSVSuccess

        End Select

        ' Text stays empty for any other action; the toast hides itself after three seconds.
        Dim toast1 = New ToastSuccess(notificationString, ToastClosingMode.AutoHide())
        toast1.AutoHideTimeoutInSeconds = 3

        Dim showToastMessage = New ShowToastMessage With {.Toast = toast1}

        Messenger.Default.Send(showToastMessage)
    End Sub

    Private Sub BuildExportTriples(exportSubset As ExportSubset)
        Dim builder = New ListTripleBuilder(_profile, _session.Measurements.Items)

        With builder
            .IncludeHierarchicalIndex()
            .IncludeStartTimeTriple()
            .IncludeTriplesFromProfile()

            ' Without AllWithResults, only the index, start time, profile and comment columns are
            ' exported.
            If exportSubset = exportSubset.AllWithResults Then
                .IncludeTriplesFromSession()
            End If

            'Add Comments and ErrorCode to triples

            .IncludeCommentTriple()

            .PurgeTripleDoubles()
        End With

        _exportTriples = builder.Triples
        ' Appended after the purge, so the error message is always the last column and is not
        ' subject to duplicate removal.
        _exportTriples.Add(New MeasurementItemIdentifierTriple(ItemTypes.ErrorMessage, [Sensors].Digitizer, DeviceTypes.AccuGoldDevice))
    End Sub

    ''' <summary>
    ''' Converts the built triples into a table, then produces a CSV of the table
    ''' and calss ExportText() to export it.
    ''' Expects _exportTriples to be set.
    ''' </summary>
    Private Sub ExportToTarget()
        Dim text = BuildExportText()

        If _settings.Action = ExportAction.CopyToClipboard Then
            ClipboardExport(text)
        Else
            CsvExport(text)
        End If
    End Sub

    Private Function BuildExportText() As String
        Dim session2Table = New SessionToStringTable(_session.Measurements.Items, _exportTriples)
        ' Numbers and dates follow the user's culture unless International formatting forces
        ' en-US.
        Dim culture = Thread.CurrentThread.CurrentCulture
        _separator = vbTab

        If _settings.ExportFormat = ExportFormatting.International Then
            culture = New CultureInfo("en-US")
        End If

        ' Clipboard text is always tab-separated. CSV uses the culture's list separator, which is
        ' a comma for en-US.
        If _settings.Action = ExportAction.CopyToClipboard Then
            _separator = vbTab
        Else
            _separator = culture.TextInfo.ListSeparator
        End If

        ' Must run after _separator is set, because FormatFieldForCsv checks fields against it.
        Dim table = session2Table.Convert(_settings.IncludeHeader, culture)
        Return ConvertTableToString(table, _separator)
    End Function

    Private Shared Sub ClipboardExport(text As String)
        Try
            Clipboard.SetText(text)
        Catch ex As Exception
            ' Clipboard access can fail while another process holds it; the failure is reported to
            ' the user instead of propagating.
            Log.WarnException("Paste failed", ex)
            MsgBox(My.Resources.ViewModelResources.PasteFailedDialogBody, MsgBoxStyle.Exclamation, My.Resources.ViewModelResources.PasteFailedDialogTitle)
        End Try
    End Sub

    Private Function ConvertTableToString(table As Collections.ObjectModel.Collection(Of Collections.ObjectModel.Collection(Of String)), separator As String) As String
        Dim str = New StringBuilder

        ' Every field, including the last, is followed by the separator, so each row ends with
        ' one.
        For Each row In table
            For Each f In row
                Dim formattedField = FormatField(f)
                str.Append(formattedField)
                str.Append(separator)
            Next

            str.AppendLine()
        Next

        Return str.ToString()
    End Function

    Private Function FormatField([field] As String) As String
        Dim str As String

        'Depending on the action, a slightly different handling of the fields is in order. 
        Select Case _settings.Action
            Case ExportAction.CopyToClipboard
                str = FormatFieldForClipboard([field])

            Case ExportAction.WriteToCsv
                str = FormatFieldForCsv([field])

            Case Else
                ' Reached only for an action other than clipboard or CSV.
                Throw New NotImplementedException
        End Select

        Return str
    End Function

    Private Shared Function FormatFieldForClipboard([field] As String) As String
        'substitute tab and linebreak characters with space
        If [field].Contains(vbCrLf) Or [field].Contains(vbTab) Or [field].Contains(vbCr) Or [field].Contains(vbLf) Then
            Return [field].Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbTab, " ")
        Else
            Return [field]
        End If
    End Function

    Private Function FormatFieldForCsv([field] As String) As String
        'If either " \r \n \r\n or the separator string are contained, the fields needs encapsulating ".
        'In addition, " is substituted with "".

        If [field].Contains(vbCrLf) Or [field].Contains(vbCr) Or [field].Contains(vbLf) Or [field].Contains(vbTab) Or [field].Contains(_separator) Or [field].Contains(""""c) Then
            ' Quotes are doubled before wrapping, e.g. a"b becomes "a""b". Line breaks then become
            ' spaces so each record stays on one line. Tabs and separators stay inside the quotes.
            Dim encapsulatedField = [field].Replace(""""c.ToString(), """""")

            encapsulatedField = encapsulatedField.Replace(vbCrLf, " ")
            encapsulatedField = encapsulatedField.Replace(vbCr, " ")
            encapsulatedField = encapsulatedField.Replace(vbLf, " ")

            encapsulatedField = """" & encapsulatedField & """"

            Return encapsulatedField
        End If

        Return [field]
    End Function

    ''' <summary>
    ''' Send a message to the view so that shows a save dialog for a csv file.
    ''' </summary>
    Private Sub CsvExport(exportText As String)
        Dim standardPath = GetExportStandardPath()
        Dim m = New ShowExportCsvFileSaveDialog(Me, Sub(fileName)
                                                        ' An empty or missing name means the dialog was
                                                        ' cancelled; nothing is written and the stored path
                                                        ' is kept.
                                                        If Not String.IsNullOrEmpty(fileName) Then
                                                            SaveExportStandardPath(fileName)
                                                            WriteCsvFile(fileName, exportText)
                                                        End If
                                                    End Sub, standardPath)
        Messenger.Default.Send(m)
    End Sub

    ''' <summary>
    ''' Returns the currently set export path. If none is existing, the eusers directory is returned.
    ''' </summary>
    ''' <returns>Export directory.</returns>
    Private Shared Function GetExportStandardPath() As String
        Dim lastPath = My.Settings.ExportStandardPath
        ' Null or empty falls back to the user's Documents folder.
        If String.IsNullOrEmpty(lastPath) Then
            'When there is no standard path yet, insert the user's directory.
            Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Else
            Return lastPath
        End If
    End Function

    ''' <summary>
    ''' Saves the standard export path in the settings.
    ''' </summary>
    ''' <param name="fileName">File name.</param>
    Private Shared Sub SaveExportStandardPath(fileName As String)
        Dim fi = New FileInfo(fileName)
        ' Only the folder is stored, so the next save dialog opens there.
        My.Settings.ExportStandardPath = fi.Directory.FullName
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Writes the exported text to a csv file.
    ''' </summary>
    ''' <param name="csvFileName">Filename to write to.</param>
    ''' <param name="text">Text to be exported.</param>
    Private Shared Sub WriteCsvFile(csvFileName As String, text As String)
        Dim f As FileStream = Nothing
        Try
            ' Encoding.Default is the system ANSI code page; no byte order mark is written.
            Dim bytes = Encoding.Default.GetBytes(text)
            ' Overwrites an existing file of the same name.
            f = File.Create(csvFileName)
            f.Write(bytes, 0, bytes.Length)
            f.Flush()
        Catch ex As Exception
            Log.WarnException("Could not write file!", ex)
            ' Errors are shown and logged, not rethrown.
            MsgBox(My.Resources.ViewModelResources.ErrorMessageFileSaveFailed, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.ViewModelResources.ErrorMessageTitle)
        Finally
            ' The stream is closed in every case, even when Create or Write failed.
            If f IsNot Nothing Then
                f.Close()
            End If
        End Try
    End Sub
End Class
End Namespace
