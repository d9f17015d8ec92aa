Imports System.IO
Imports System.IO.Abstractions
Imports Obdedex.MeasurementFramework.Measurement

Namespace Session

    ''' <summary>
    ''' Keeps a backup file of every finished measurement of the session, so measurements survive a
    ''' crash. Backup files this saver did not write are left from an earlier run: they can be
    ''' counted and their measurements appended to the session. Setting another session removes the
    ''' saver's own backups.
    ''' </summary>
    Public Class BackupAutoSaver

        Private Const BackupFileExtension As String = ".backup"
        Private ReadOnly _fileSystem As IFileSystem = New FileSystem()
        Private ReadOnly _ownFiles As New Dictionary(Of SingleMeasurement, String)
        Private Shared _lastBackupStamp As Long
        Private _session As MeasurementSession

        Public Sub New(session As MeasurementSession)
            BackupDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Talbelia", "Accu-Gold 3", "Backup")
            _fileSystem.Directory.CreateDirectory(BackupDirectory)
            Me.Session = session
        End Sub

        Public ReadOnly Property BackupDirectory As String

        Public Property Session As MeasurementSession
            Get
                Return _session
            End Get
            Set(value As MeasurementSession)
                If _session IsNot Nothing Then
                    RemoveHandler _session.Measurements.CollectionChanged, AddressOf OnMeasurementsChanged
                    For Each m In _session.Measurements.Items
                        RemoveHandler m.MeasurementStateChanged, AddressOf OnMeasurementStateChanged
                    Next
                End If
                For Each m In _ownFiles.Keys.ToList()
                    DeleteBackup(m)
                Next
                _session = value
                If _session IsNot Nothing Then
                    AddHandler _session.Measurements.CollectionChanged, AddressOf OnMeasurementsChanged
                    For Each m In _session.Measurements.Items
                        AddHandler m.MeasurementStateChanged, AddressOf OnMeasurementStateChanged
                    Next
                End If
            End Set
        End Property

        Private Sub OnMeasurementsChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            If e.OldItems IsNot Nothing Then
                For Each m As SingleMeasurement In e.OldItems
                    RemoveHandler m.MeasurementStateChanged, AddressOf OnMeasurementStateChanged
                    DeleteBackup(m)
                Next
            End If
            If e.NewItems IsNot Nothing Then
                For Each m As SingleMeasurement In e.NewItems
                    AddHandler m.MeasurementStateChanged, AddressOf OnMeasurementStateChanged
                    If m.MeasurementState = MeasurementState.Finished Then Backup(m)
                Next
            End If
        End Sub

        Private Sub OnMeasurementStateChanged(sender As Object, e As MeasurementStateChangedEventArgs)
            If e.NewState = MeasurementState.Finished Then Backup(DirectCast(sender, SingleMeasurement))
        End Sub

        Private Sub Backup(measurement As SingleMeasurement)
            Dim fileName As String = Nothing
            If Not _ownFiles.TryGetValue(measurement, fileName) Then
                ' Named by a rising time stamp first, so the names sort in recorded order.
                _lastBackupStamp = Math.Max(Date.UtcNow.Ticks, _lastBackupStamp + 1)
                fileName = Path.Combine(BackupDirectory, $"{_lastBackupStamp:D19}_{Guid.NewGuid()}{BackupFileExtension}")
                _ownFiles.Add(measurement, fileName)
            End If
            SessionFile.Write(_fileSystem, fileName, {measurement})
        End Sub

        Private Sub DeleteBackup(measurement As SingleMeasurement)
            Dim fileName As String = Nothing
            If Not _ownFiles.TryGetValue(measurement, fileName) Then Return
            _ownFiles.Remove(measurement)
            If _fileSystem.File.Exists(fileName) Then _fileSystem.File.Delete(fileName)
        End Sub

        Private Function OldBackupFiles() As List(Of String)
            Return _fileSystem.Directory.GetFiles(BackupDirectory, "*" & BackupFileExtension).Except(_ownFiles.Values).OrderBy(Function(f) f, StringComparer.Ordinal).ToList()
        End Function

        Public Function HowManyFilesAreThereThatCouldBeBackups() As Integer
            Return OldBackupFiles().Count
        End Function

        ''' <summary>
        ''' Calls found when backups of an earlier run are there.
        ''' </summary>
        Public Sub CheckForOldMeasurements(found As Action(Of EventArgs))
            If HowManyFilesAreThereThatCouldBeBackups() > 0 Then found(EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Appends the measurements of the earlier run's backups to the session, in the order they
        ''' were recorded, and deletes those files. Backups that cannot be read are kept and reported
        ''' together in an AggregateException after the others are appended.
        ''' </summary>
        Public Function GetAndAppendOldMeasurementsToSession() As List(Of SingleMeasurement)
            Dim restored As New List(Of SingleMeasurement)
            Dim errors As New List(Of Exception)
            For Each fileName In OldBackupFiles()
                Try
                    Dim measurements = SessionFile.Read(_fileSystem, fileName).Measurements.Items.ToList()
                    For Each m In measurements
                        _session.Measurements.Items.Add(m)
                        restored.Add(m)
                    Next
                    _fileSystem.File.Delete(fileName)
                Catch ex As Exception
                    errors.Add(New MeasurementSessionException($"The backup {fileName} could not be restored", ex))
                End Try
            Next
            If errors.Any() Then Throw New AggregateException(errors)
            Return restored
        End Function

    End Class

End Namespace
