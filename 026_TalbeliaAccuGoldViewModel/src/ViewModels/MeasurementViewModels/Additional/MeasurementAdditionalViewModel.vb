' Shows extra information about the measurement selected elsewhere in the application, and lets
' the user copy it as text or export raw data to a file. A SelectedMeasurementChangedMessage
' stores the measurement, rebuilds the header and runs it through
' SingleMeasurementToAdditionalInfoItemsConverter. A DisplayLanguageChangedMessage repeats that
' step on the stored measurement. The copy command is enabled only while items exist, and export
' only while the IExportRawData reports raw data. Outcomes are reported to the user by sending
' ShowToastMessage on the same messenger.
Imports System.IO
Imports System.Text
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.Header
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Toast

Namespace ViewModels.MeasurementViewModels.Additional
  Public Class MeasurementAdditionalViewModel
    Inherits MeasurementViewModelBase

    Private Shared ReadOnly _log As Logger = New Logger("Talbelia.AccuGold.ViewModel.RuntimeViewModels.MeasurementViewModels.Additional.MeasurementAdditionalViewModel")
    Private ReadOnly _copyToClipboardCommand As RelayCommand
    Private ReadOnly _exportRawDataCommand As RelayCommand
    Private ReadOnly _additionalInfoItemConverter As SingleMeasurementToAdditionalInfoItemsConverter
    Private ReadOnly _rawDataExporter As IExportRawData
    Private _measurement As SingleMeasurement
    ''' <summary>
    ''' Starts empty, so CanCopyToClipboard and ConvertItemsToString work before any measurement
    ''' message arrives. Each selection change replaces the list rather than changing its contents.
    ''' </summary>
    Private _additionalInfoItems As List(Of AdditionalInfoItem) = New List(Of AdditionalInfoItem)
    ''' <summary>
    ''' Command view models offered to the view. The constructor builds this list once, with a
    ''' single entry that wraps the copy command.
    ''' </summary>
    Private _commands As List(Of ViewModelBase)

    Public ReadOnly Property Commands As List(Of ViewModelBase)
      Get
        Return _commands
      End Get
    End Property
    Public ReadOnly Property AdditionalInfoItems As List(Of AdditionalInfoItem)
      Get
        Return _additionalInfoItems
      End Get
    End Property
    Public ReadOnly Property CopyToClipboardCommand As RelayCommand
      Get
        Return _copyToClipboardCommand
      End Get
    End Property


    Public ReadOnly Property ExportRawDataCommand As RelayCommand
      Get
        Return _exportRawDataCommand
      End Get
    End Property
    ''' <summary>
    ''' Uses the global default messenger and a new RawDataExporter. The other overload lets callers
    ''' supply their own messenger and exporter.
    ''' </summary>
    Public Sub New()
      Me.New(Messenger.Default, New RawDataExporter())
    End Sub

    Public Sub New(messenger As IMessenger, rawDataExporter As IExportRawData)
      MyBase.New(messenger)

      _additionalInfoItemConverter = New SingleMeasurementToAdditionalInfoItemsConverter()
      _copyToClipboardCommand = New RelayCommand(AddressOf CopyToClipboard, AddressOf CanCopyToClipboard)
      _exportRawDataCommand = New RelayCommand(AddressOf ExportRawData, AddressOf IsRawDataAvailable)
      _rawDataExporter = rawDataExporter

      ' This instance is the recipient of both registrations, so messages sent on this messenger
      ' after construction reach the handlers below.
      MyBase.MessengerInstance.Register(Of SelectedMeasurementChangedMessage)(Me, AddressOf OnSelectedMeasurementChanged)
      ' Reprocesses the last stored measurement, which may still be Nothing, so the header and
      ' item labels are rebuilt after the language changes. The converter returns an empty list
      ' for Nothing.
      MyBase.MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, (Sub(msg)
                                                                                 SelectedMeasurementChanged(_measurement)
                                                                               End Sub))

      _commands = New List(Of ViewModelBase) From {New CopyAdditionalInfoToClipboardUICommand(_copyToClipboardCommand)}
    End Sub

    Private Sub OnSelectedMeasurementChanged(message As SelectedMeasurementChangedMessage)
      _log.Debug("MeasurementAdditionalViewModel: SelectedMeasurementChangedMessage received")
      SelectedMeasurementChanged(message.Content)
    End Sub

    ''' <summary>
    ''' The field is assigned first, so the language handler can reuse it later. The notification
    ''' comes after _additionalInfoItems is replaced, because the list instance itself changes
    ''' rather than its contents.
    ''' </summary>
    Private Sub SelectedMeasurementChanged(measurement As SingleMeasurement)
      _measurement = measurement
      Me.Header = New MeasurementHeader(measurement)
      ' At runtime Convert returns a List, either a new one or the result of ToList, so it fits
      ' this List field even though its declared return type is IEnumerable.
      _additionalInfoItems = _additionalInfoItemConverter.Convert(measurement)
      MyBase.RaisePropertyChanged("AdditionalInfoItems")
    End Sub

    ''' <summary>
    ''' Any exception, whether from building the text or from the clipboard wrapper, is caught and
    ''' shown as a failure toast instead of escaping the command.
    ''' </summary>
    Private Sub CopyToClipboard()
      Try
        Dim textToCopy As String = ConvertItemsToString()
        Dim clipboard As New ClipboardWrapper
        clipboard.Clear()
        clipboard.SetText(textToCopy)
        ShowCopyInfosToClipboardSucceeded()
      Catch ex As Exception
        ShowCopyInfoToClipboardFailed()
      End Try
    End Sub

    Private Sub ShowCopyInfosToClipboardSucceeded()
      Dim successToast As ToastSuccess = New ToastSuccess(ViewModelResources.AdditionalInfosToClipboardDialog_Title,
                                                          ViewModelResources.AdditionalInfosToClipboardDialog_Body,
                                                          ToastClosingMode.AutoHide())
      MessengerInstance.Send(New ShowToastMessage(successToast))
    End Sub

    Private Sub ShowCopyInfoToClipboardFailed()
      Dim failToast As ToastFail = New ToastFail(ViewModelResources.PasteFailedDialogTitle,
                                                 ViewModelResources.PasteFailedDialogBody,
                                                 ToastClosingMode.AutoHide())
      MessengerInstance.Send(New ShowToastMessage(failToast))
    End Sub

    ''' <summary>
    ''' Writes one line per item as sensor label, tab, item label, tab, value. For example, three
    ''' items give three lines of three tab-separated columns. The Group property is not written.
    ''' </summary>
    Private Function ConvertItemsToString() As String
      Dim stream As StringBuilder = New StringBuilder()
      For Each item As AdditionalInfoItem In _additionalInfoItems
        stream.Append(item.Sensor.LabelResource.Label)
        stream.Append(vbTab)
        stream.Append(item.Item.LabelResource.Label)
        stream.Append(vbTab)
        stream.Append(item.Value)
        stream.AppendLine()
      Next

      Return stream.ToString()
    End Function

    ''' <summary>
    ''' An incomplete or missing measurement produces zero items, so copying stays disabled in that
    ''' case.
    ''' </summary>
    Private Function CanCopyToClipboard() As Boolean
      Return _additionalInfoItems.Count <> 0
    End Function

    ''' <summary>
    ''' Offers the exporter's current raw data file name, without its directory, as the default in a
    ''' save dialog. If the dialog is cancelled, nothing is exported.
    ''' </summary>
    Private Sub ExportRawData()
      Dim fileName As String = Path.GetFileName(_rawDataExporter.GetRawDataFileNameWithFullPath())

      Dim fileDialog As ViewModel.Helpers.FileDialog.ISaveFileDialog = CreateExportRawDataFileDialog(fileName)

      If fileDialog.ShowDialog() Then
        Try
          _rawDataExporter.ExportRawData(fileDialog.FileName)
          ShowExportSucceededToast()
        Catch ex As RawDataExportException
          _log.Warn(ex.Message, ex)
          ShowExportFailedToast()
        End Try
      End If
    End Sub

    ''' <summary>
    ''' RelayCommand calls this for each CanExecute query, so the export command's availability
    ''' follows the exporter's current state.
    ''' </summary>
    Private Function IsRawDataAvailable() As Boolean
      Return _rawDataExporter.IsRawDataAvailable()
    End Function

    ''' <summary>
    ''' Marked Overridable and Private Protected, so derived classes in this assembly can supply a
    ''' different ISaveFileDialog.
    ''' </summary>
    Private Protected Overridable Function CreateExportRawDataFileDialog(fileName As String) As ViewModel.Helpers.FileDialog.ISaveFileDialog
      Return New ViewModel.Helpers.FileDialog.SaveFileDialogWrapper() With {.Filter = ViewModelResources.ExportRawDataDialogFilter,
                                    .Title = ViewModelResources.ExportRawDataDialogTitle,
                                    .FileName = fileName}

    End Function

    Private Sub ShowExportSucceededToast()
      Dim successToast As ToastSuccess = New ToastSuccess(ViewModelResources.ExportRawDataSuccessTitle, ViewModelResources.ExportRawDataSuccessBody, ToastClosingMode.AutoHide())
      MessengerInstance.Send(New ShowToastMessage(successToast))
    End Sub

    Private Sub ShowExportFailedToast()
      Dim failToast As ToastFail = New ToastFail(ViewModelResources.ExportRawDataFailedTitle, ViewModelResources.ExportRawDataFailedBody, ToastClosingMode.AutoHide())
      MessengerInstance.Send(New ShowToastMessage(failToast))
    End Sub

  End Class
End Namespace
