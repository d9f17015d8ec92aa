Imports System.IO.Abstractions
Imports Obdedex.MeasurementFramework.Measurement

Namespace Session

    ''' <summary>
    ''' The measurements the user works on, with the file they come from or go to. Any change of
    ''' the measurements or the title marks the session changed until it is saved.
    ''' </summary>
    Public Class MeasurementSession
        Implements IDisposable

        Private _title As String
        Private _hasChanged As Boolean
        Private ReadOnly _watchedMeasurements As New List(Of SingleMeasurement)

        Public Sub New()
            Me.New(New MeasurementCollection(), String.Empty)
        End Sub

        Public Sub New(measurements As MeasurementCollection, fileName As String)
            Me.New(measurements, fileName, String.Empty, Guid.NewGuid(), Date.Now)
        End Sub

        Public Sub New(measurements As MeasurementCollection, fileName As String, title As String, id As Guid, updatedAt As Date)
            Me.Measurements = measurements
            Me.FileName = fileName
            _title = title
            Me.Id = id
            Me.UpdatedAt = updatedAt
            AddHandler measurements.CollectionChanged, AddressOf OnMeasurementsChanged
            For Each m In measurements.Items
                Watch(m)
            Next
        End Sub

        Public ReadOnly Property Measurements As MeasurementCollection
        Public Property FileName As String
        Public ReadOnly Property Id As Guid
        Public Property UpdatedAt As Date

        Public Property Title As String
            Get
                Return _title
            End Get
            Set(value As String)
                If value = _title Then Return
                _title = value
                MarkChanged()
            End Set
        End Property

        Public ReadOnly Property SessionHasChanged As Boolean
            Get
                Return _hasChanged
            End Get
        End Property

        Private Sub MarkChanged()
            _hasChanged = True
            UpdatedAt = Date.Now
        End Sub

        Private Sub OnMeasurementsChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            If e.OldItems IsNot Nothing Then
                For Each m As SingleMeasurement In e.OldItems
                    Unwatch(m)
                Next
            End If
            If e.NewItems IsNot Nothing Then
                For Each m As SingleMeasurement In e.NewItems
                    Watch(m)
                Next
            End If
            MarkChanged()
        End Sub

        Private Sub OnMeasurementItemsChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            MarkChanged()
        End Sub

        Private Sub Watch(measurement As SingleMeasurement)
            If measurement Is Nothing Then Return
            AddHandler measurement.MeasurementItemCollection.CollectionChanged, AddressOf OnMeasurementItemsChanged
            _watchedMeasurements.Add(measurement)
        End Sub

        Private Sub Unwatch(measurement As SingleMeasurement)
            If measurement Is Nothing Then Return
            RemoveHandler measurement.MeasurementItemCollection.CollectionChanged, AddressOf OnMeasurementItemsChanged
            _watchedMeasurements.Remove(measurement)
        End Sub

        Public Shared Function Open(fileName As String) As MeasurementSession
            Return Open(New FileSystem(), fileName)
        End Function

        ''' <summary>
        ''' Reads a session file; a journal session file gives a JournalSession. Any failure throws
        ''' MeasurementSessionException.
        ''' </summary>
        Public Shared Function Open(fileSystem As IFileSystem, fileName As String) As MeasurementSession
            Try
                Return SessionFile.Read(fileSystem, fileName)
            Catch ex As Exception
                Throw New MeasurementSessionException($"Could not open session {fileName}", ex)
            End Try
        End Function

        ''' <summary>
        ''' Writes the session to the file, which it then belongs to. rawData (may be Nothing) names
        ''' per collection the raw data files to pack with it and their entry prefixes. Any failure
        ''' throws MeasurementSessionException; a missing raw data file is its RawDataNotFoundException.
        ''' </summary>
        Public Sub SaveAs(fileSystem As IFileSystem, fileName As String, rawData As Dictionary(Of String, List(Of Tuple(Of String, String))))
            Try
                SessionFile.Write(fileSystem, fileName, Me, rawData)
            Catch ex As Exception
                Throw New MeasurementSessionException($"Could not save session {fileName}", ex)
            End Try
            Me.FileName = fileName
            _hasChanged = False
        End Sub

        ''' <summary>
        ''' This session as a journal session in the workspace, with the same measurements, title
        ''' and id. A journal session that already has its file there is returned as it is.
        ''' </summary>
        Public Function ToJournalSession(workspace As String) As JournalSession
            Dim journalSession As New JournalSession(Measurements, workspace, Title, Id)
            If TypeOf Me Is JournalSession AndAlso FileName = journalSession.FileName Then
                journalSession.Dispose()
                Return DirectCast(Me, JournalSession)
            End If
            Return journalSession
        End Function

        ''' <summary>
        ''' Stops watching the measurements; the measurements themselves stay as they are.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            RemoveHandler Measurements.CollectionChanged, AddressOf OnMeasurementsChanged
            For Each m In _watchedMeasurements.ToList()
                Unwatch(m)
            Next
        End Sub

    End Class

End Namespace
