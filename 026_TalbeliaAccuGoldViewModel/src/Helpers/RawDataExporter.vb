' Tracks the currently selected measurement, received through SelectedMeasurementChangedMessage,
' and copies the raw data file named in it to a target path. The path comes from the measurement's
' RawDataFileName item, so availability needs both that item and the file on disk.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Obdedex.BuildingBlocks
Imports System.IO.Abstractions
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Values

Namespace Helpers

    Public Class RawDataExporter
        Implements IExportRawData

        Private ReadOnly _fileSystem As IFileSystem

        Public Sub New()
            ' The parameterless constructor uses the real file system and the shared default
            ' messenger.
            Me.New(New FileSystem(), Messenger.Default)
        End Sub

        Public Sub New(fileSystem As IFileSystem, messenger As Messenger)
            _fileSystem = fileSystem
            ' Selection state comes only from these messages. Until one arrives, no measurement is
            ' current and IsRawDataAvailable returns False.
            messenger.Register(Of SelectedMeasurementChangedMessage)(Me, AddressOf OnSelectedMeasurementChanged)
        End Sub

        Private _currentMeasurement As SingleMeasurement

        Private Sub OnSelectedMeasurementChanged(msg As SelectedMeasurementChangedMessage)
            _currentMeasurement = msg.Content
        End Sub

        Public Function IsRawDataAvailable() As Boolean Implements IExportRawData.IsRawDataAvailable
            If _currentMeasurement IsNot Nothing AndAlso _currentMeasurement.MeasurementItemCollection.Contains(ItemTypes.RawDataFileName) AndAlso _fileSystem.File.Exists(GetRawDataFileNameWithFullPath()) Then
                Return True
            End If
            Return False
        End Function

        Public Function GetRawDataFileNameWithFullPath() As String Implements IExportRawData.GetRawDataFileNameWithFullPath
            ' An empty string signals that there is no measurement or no raw data item.
            If _currentMeasurement Is Nothing OrElse Not _currentMeasurement.MeasurementItemCollection.Contains(ItemTypes.RawDataFileName) Then Return ""

            ' Takes the path from the first entry stored under the raw data item.
            Return TryCast(_currentMeasurement.MeasurementItemCollection.Items(ItemTypes.RawDataFileName).First.Result, ValueOfString).Data
        End Function

        Public Sub ExportRawData(targetPath As String) Implements IExportRawData.ExportRawData
            Try
                ' File.Copy without an overwrite flag fails if targetPath already exists. That
                ' failure, and any other such as an empty source path, is rethrown as
                ' RawDataExportException with the original as inner exception.
                _fileSystem.File.Copy(GetRawDataFileNameWithFullPath(), targetPath)
            Catch ex As Exception
                Throw New RawDataExportException("Export failed: " + ex.Message, ex)
            End Try
        End Sub

    End Class

    Public Class RawDataExportException
        Inherits Exception
        Sub New(message As String, ex As Exception)
            MyBase.New(message, ex)
        End Sub
    End Class
End Namespace
