Imports System.Globalization
Imports System.IO
Imports System.IO.Abstractions
Imports System.Text
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Zip

Namespace Session

    ''' <summary>
    ''' The session file: a zip archive with an "Info" entry, one "&lt;value&gt;TAB&lt;identifier&gt;" line
    ''' per property (Title, Id, UpdatedAt, SessionType), and a "Measurements" entry written by
    ''' MeasurementSerializer. Raw data files go into folders named by their collection.
    ''' </summary>
    Friend NotInheritable Class SessionFile

        ''' <summary>
        ''' Read looks up these two entry names through ReadText, which throws InvalidDataException
        ''' when either entry is missing from the archive.
        ''' </summary>
        Friend Const InfoEntry As String = "Info"
        Friend Const MeasurementsEntry As String = "Measurements"
        ''' <summary>
        ''' Each identifier is the text after the TAB on its Info line, and ParseInfo keys its
        ''' dictionary on it.
        ''' </summary>
        Private Const TitleIdentifier As String = "Title"
        Private Const IdIdentifier As String = "Id"
        Private Const UpdatedAtIdentifier As String = "UpdatedAt"
        Private Const SessionTypeIdentifier As String = "SessionType"
        ''' <summary>
        ''' Read builds a JournalSession only when the SessionType line holds exactly this value;
        ''' any other value, or no SessionType line, gives a plain MeasurementSession.
        ''' </summary>
        Private Const JournalSessionType As String = "JournalSession"
        Private Const MeasurementSessionType As String = "MeasurementSession"

        ''' <summary>
        ''' Private constructor: the class is only a holder for shared members.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The archive is built completely in memory and written with a single WriteAllBytes, so an
        ''' exception while packing (for example RawDataNotFoundException) leaves any existing file
        ''' at fileName untouched.
        ''' </summary>
        Friend Shared Sub Write(fileSystem As IFileSystem, fileName As String, session As MeasurementSession, rawData As Dictionary(Of String, List(Of Tuple(Of String, String))))
            Using buffer As New MemoryStream()
                Using zip As New ZipFile(buffer)
                    zip.AddEntry(InfoEntry, BuildInfo(session))
                    zip.AddEntry(MeasurementsEntry, MeasurementSerializer.Serialize(session.Measurements.Items))
                    If rawData IsNot Nothing Then AddRawData(fileSystem, zip, rawData)
                End Using
                fileSystem.File.WriteAllBytes(fileName, buffer.ToArray())
            End Using
        End Sub

        ''' <summary>
        ''' Writes the measurements alone as a session file of a new id (a backup).
        ''' </summary>
        Friend Shared Sub Write(fileSystem As IFileSystem, fileName As String, measurements As IEnumerable(Of SingleMeasurement))
            Using buffer As New MemoryStream()
                Using zip As New ZipFile(buffer)
                    ' A backup has an empty title, a fresh id, the current time and always the
                    ' MeasurementSession type, so reading it back never gives a JournalSession; no
                    ' raw data is packed.
                    zip.AddEntry(InfoEntry, BuildInfo(String.Empty, Guid.NewGuid(), Date.Now, MeasurementSessionType))
                    zip.AddEntry(MeasurementsEntry, MeasurementSerializer.Serialize(measurements))
                End Using
                fileSystem.File.WriteAllBytes(fileName, buffer.ToArray())
            End Using
        End Sub

        Private Shared Function BuildInfo(session As MeasurementSession) As String
            ' The type line follows the runtime type, so a JournalSession saved through the base
            ' class still reads back as a JournalSession.
            Return BuildInfo(session.Title, session.Id, session.UpdatedAt, If(TypeOf session Is JournalSession, JournalSessionType, MeasurementSessionType))
        End Function

        Private Shared Function BuildInfo(title As String, id As Guid, updatedAt As Date, sessionType As String) As String
            ' Value first, identifier last, so ParseInfo can split on the last TAB: a title
            ' "A<TAB>B" is written as "A<TAB>B<TAB>Title" and still reads back as "A<TAB>B". The
            ' "o" format with invariant culture matches Read's Date.Parse with RoundtripKind,
            ' which keeps the date's Kind.
            Dim lines = {
                $"{title}{vbTab}{TitleIdentifier}",
                $"{id}{vbTab}{IdIdentifier}",
                $"{updatedAt.ToString("o", CultureInfo.InvariantCulture)}{vbTab}{UpdatedAtIdentifier}",
                $"{sessionType}{vbTab}{SessionTypeIdentifier}"
            }
            ' Lines end in Environment.NewLine, and ParseInfo accepts CRLF, LF and CR, so a file
            ' written on either line-ending convention reads back.
            Return String.Join(Environment.NewLine, lines)
        End Function

        Private Shared Sub AddRawData(fileSystem As IFileSystem, zip As ZipFile, rawData As Dictionary(Of String, List(Of Tuple(Of String, String))))
            For Each collection In rawData
                For Each rawFile In collection.Value
                    ' Empty paths are skipped without error, while a path that does not exist
                    ' stops the whole save.
                    If String.IsNullOrEmpty(rawFile.Item1) Then Continue For
                    If Not fileSystem.File.Exists(rawFile.Item1) Then Throw New RawDataNotFoundException(rawFile.Item1)
                    ' Entry name is "collection/prefix_filename": collection "Run1", prefix "A"
                    ' and path "C:\data\log.bin" give "Run1/A_log.bin".
                    zip.AddEntry($"{collection.Key}/{rawFile.Item2}_{Path.GetFileName(rawFile.Item1)}", fileSystem.File.ReadAllBytes(rawFile.Item1))
                Next
            Next
        End Sub

        Friend Shared Function Read(fileSystem As IFileSystem, fileName As String) As MeasurementSession
            Dim info As Dictionary(Of String, String)
            Dim measurements As New MeasurementCollection()
            ' The whole file is read into memory before the archive is opened.
            Using zip = ZipFile.Read(New MemoryStream(fileSystem.File.ReadAllBytes(fileName)))
                info = ParseInfo(ReadText(zip, InfoEntry))
                For Each m In MeasurementSerializer.Deserialize(ReadText(zip, MeasurementsEntry))
                    measurements.Items.Add(m)
                Next
            End Using

            ' Title is optional and defaults to empty; Id and UpdatedAt are required, so a missing
            ' line throws KeyNotFoundException and a malformed value FormatException, both of
            ' which MeasurementSession.Open wraps.
            Dim title = If(info.ContainsKey(TitleIdentifier), info(TitleIdentifier), String.Empty)
            Dim id = Guid.Parse(info(IdIdentifier))
            Dim updatedAt = Date.Parse(info(UpdatedAtIdentifier), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
            If info.ContainsKey(SessionTypeIdentifier) AndAlso info(SessionTypeIdentifier) = JournalSessionType Then
                ' Only the journal session is given the file name as its last argument, after the
                ' date.
                Return New JournalSession(measurements, title, id, updatedAt, fileName)
            End If
            Return New MeasurementSession(measurements, fileName, title, id, updatedAt)
        End Function

        Private Shared Function ReadText(zip As ZipFile, entryName As String) As String
            Dim entry = zip.Item(entryName)
            If entry Is Nothing Then Throw New InvalidDataException($"The session file has no {entryName} entry")
            Using stream As New MemoryStream()
                entry.Extract(stream)
                ' Entry bytes are decoded as UTF-8.
                Return Encoding.UTF8.GetString(stream.ToArray())
            End Using
        End Function

        ''' <summary>
        ''' Identifier to value; the value is the text before the last TAB of a line.
        ''' </summary>
        Private Shared Function ParseInfo(text As String) As Dictionary(Of String, String)
            Dim result As New Dictionary(Of String, String)
            ' Blank lines are dropped, and lines without a TAB are ignored below.
            For Each line In text.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
                Dim tab = line.LastIndexOf(vbTab, StringComparison.Ordinal)
                If tab < 0 Then Continue For
                Dim identifier = line.Substring(tab + 1)
                ' If an identifier occurs twice, the first line wins.
                If Not result.ContainsKey(identifier) Then result.Add(identifier, line.Substring(0, tab))
            Next
            Return result
        End Function

    End Class

End Namespace
