Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports System.IO.Abstractions
Imports Obdedex.MeasurementFramework.Types

''' <summary>
''' Builds a SessionMetaInfo summary from a JournalSession by copying its identity, file name and
''' title and deriving the remaining fields. The file creation time is read through the passed
''' IFileSystem, the last-measurement time is the newest Timestamp, and sensors come from
''' MeasurementCharacteristicEvaluator.
''' </summary>
Public Module SessionMetaInfoExtensions
    <System.Runtime.CompilerServices.Extension>
    Public Function ToSessionMetaInfo(session As JournalSession, fileSystem As IFileSystem) As SessionMetaInfo
        Return New SessionMetaInfo() With {
            .Id = session.Id,
            .Filename = session.FileName,
            .Title = session.Title,
            .CreatedAt = GetFileCreationDate(session.FileName, fileSystem),
            .UpdatedAt = session.UpdatedAt,
            .LastMeasurementAddedAt = GetLastMeasurementAddedAtDate(session),
            .MeasurementCount = session.Measurements.Items.Count(),
            .Source = SessionSource.Local,
            .Sensors = GetAllSensorsFromSession(session.Measurements.Items)
        }
    End Function

    Private Function GetLastMeasurementAddedAtDate(session As JournalSession) As Date
        ' The early return keeps Max from running on an empty sequence and falls back to
        ' UpdatedAt.
        If session.Measurements.Items.Count() = 0 Then
            Return session.UpdatedAt
        End If
        Dim latestMeasurementTime = session.Measurements.Items.Select(Function(measurement) measurement.Timestamp).Max()
        ' If the maximum equals the default value Nothing, UpdatedAt is used instead.
        Return If(latestMeasurementTime = Nothing, session.UpdatedAt, latestMeasurementTime)
    End Function

    Private Function GetAllSensorsFromSession(measurements As SingleMeasurementObservableCollection) As IEnumerable(Of SensorType)
        Return MeasurementCharacteristicEvaluator.GetSensors(measurements).AsEnumerable
    End Function

    Private Function GetFileCreationDate(fileName As String, fileSystem As IFileSystem) As DateTimeOffset
        ' If the file does not exist, CreatedAt is the time of the call, so it differs between
        ' calls.
        If Not fileSystem.File.Exists(fileName) Then
            Return DateTimeOffset.Now
        End If

        ' Round-tripping through a Windows file time gives a DateTimeOffset carrying the local
        ' time zone offset.
        Return DateTimeOffset.FromFileTime(fileSystem.File.GetCreationTime(fileName).ToFileTime)
    End Function
End Module
