' Appends measurements as CSV text to one file under the temp folder, in a subfolder named after
' the entry assembly. A shared instance comes from Default, and OverrideDefault can replace it. On
' the first LogMeasurement the file is overwritten with a unit warning, and the first table also
' carries the header row. After that, each call appends data rows only. Columns are rebuilt from
' the logging profile and the measurement on every call. The culture list separator both joins
' fields and decides which fields get quoted.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.Devices.CommonTypes.Profiles

Namespace Helpers.AutoExport

  Public Class CsvMeasurementLogger
    ''' <summary>
    ''' Shared instance, created lazily by Default with the real file system, or set directly by
    ''' OverrideDefault.
    ''' </summary>
    Private Shared _singletonInstance As CsvMeasurementLogger
    ''' <summary>
    ''' Captured once in the constructor, so a later change of the thread culture does not change
    ''' the separator.
    ''' </summary>
    Private ReadOnly _separator As String
    ''' <summary>
    ''' Column definitions for the current measurement, written by BuildExportTriples and read by
    ''' BuildExportText, so the two must run in that order.
    ''' </summary>
    Private _exportTriples As List(Of MeasurementItemIdentifierTriple)
    Private ReadOnly _exportProfile As ViewingProfile = ProfileDefinitionGenerator.CreateLoggingProfile()
    ''' <summary>
    ''' True until the first LogMeasurement finishes; it drives both the file reset and the header
    ''' row.
    ''' </summary>
    Private _appendHeaderOnce As Boolean = True
    Private _autoExportFullFileName As String
    Private ReadOnly _fileSystem As IAmAFileSystem

    Public Shared ReadOnly Property [Default]() As CsvMeasurementLogger
      Get
        ' Passing Nothing to OverrideDefault makes the next access here create a fresh instance.
        If _singletonInstance Is Nothing Then _singletonInstance = New CsvMeasurementLogger(New FileSystemWrapper())
        Return _singletonInstance
      End Get
    End Property

    Protected Sub New(fileSystem As IAmAFileSystem)
      _fileSystem = fileSystem
      _separator = Thread.CurrentThread.CurrentCulture.TextInfo.ListSeparator
    End Sub

    Public Sub LogMeasurement(measurement As SingleMeasurement)
      ' The first call overwrites the file, so rows from an earlier run of the program are
      ' discarded.
      If _appendHeaderOnce Then InitFileSystem()
      BuildExportTriples(New List(Of SingleMeasurement)({measurement}))
      Dim measurementText = BuildExportText(New List(Of SingleMeasurement)({measurement}))
      _fileSystem.AppendText(_autoExportFullFileName, measurementText)
      ' Cleared only after the append, so the first call's BuildExportText still sees True and
      ' emits the header row.
      _appendHeaderOnce = False
    End Sub

    Public Shared Sub OverrideDefault(csvMeasurementLogger As CsvMeasurementLogger)
      _singletonInstance = csvMeasurementLogger
    End Sub

    Private Sub InitFileSystem()
      Dim directory = CreateAndGetAutoExportDirectoryPath()
      _autoExportFullFileName = Path.Combine(directory, ViewModelResources.AutoExportedMeasurementsFileName)
      Dim headerText = ViewModelResources.AutoExportedMeasurementsUnitWarning
      _fileSystem.WriteText(_autoExportFullFileName, headerText)
    End Sub

    Private Function CreateAndGetAutoExportDirectoryPath() As String
      Dim validApplicationName As String
      Dim entryAssembly = Assembly.GetEntryAssembly()
      If entryAssembly Is Nothing Then
        entryAssembly = Assembly.GetExecutingAssembly()
      End If
      Dim invalidPathChars As Char() = Path.GetInvalidPathChars()
      ' Each invalid path char is removed in turn from the assembly name, e.g. "My|App" becomes
      ' "MyApp".
      validApplicationName = invalidPathChars.Aggregate(entryAssembly.GetName().Name, Function(current, i) current.Replace(i, ""))
      ' Result is <temp>\<assembly name>\<export folder from resources>.
      Dim directory = Path.Combine(Path.GetTempPath(), validApplicationName, ViewModelResources.AutoExportedMeasurementsFolderName)
      If Not _fileSystem.DirectoryExists(directory) Then
        _fileSystem.CreateDirectory(directory)
      End If
      Return directory
    End Function

    Private Sub BuildExportTriples(measurements As List(Of SingleMeasurement))
      Dim listTripleBuilder = New ListTripleBuilder(_exportProfile, measurements)
      ' Call order sets column order: id, index, start time, profile items, comment, error
      ' message; PurgeTripleDoubles then drops repeated columns.
      With listTripleBuilder
        .IncludeMeasurementId()
        .IncludeHierarchicalIndex()
        .IncludeStartTimeTriple()
        .IncludeTriplesFromProfile()
        .IncludeCommentTriple()
        .IncludeErrorMessage()
        .PurgeTripleDoubles()
      End With
      ' Throws InvalidCastException if Triples is not a List(Of MeasurementItemIdentifierTriple).
      _exportTriples = CType(listTripleBuilder.Triples, List(Of MeasurementItemIdentifierTriple))
    End Sub

    Private Function BuildExportText(measurementItems As List(Of SingleMeasurement)) As String
      Dim sessionToStringTable = New SessionToStringTable(measurementItems, _exportTriples)
      ' Values are formatted with the culture current at call time, not the one captured for the
      ' separator.
      Dim rows = sessionToStringTable.Convert(_appendHeaderOnce, Thread.CurrentThread.CurrentCulture)
      Return ConvertTableToString(rows, _separator)
    End Function

    ''' <summary>
    ''' Every field, including the last, is followed by the separator, so each line ends with it:
    ''' fields "a","b" with ";" give "a;b;".
    ''' </summary>
    Private Function ConvertTableToString(table As Collection(Of Collection(Of String)), separator As String) As String
      Dim builder = New StringBuilder()
      For Each row In table
        For Each field In row
          Dim formattedField = FormatField(field)
          builder.Append(formattedField)
          builder.Append(separator)
        Next
        builder.AppendLine()
      Next
      Return builder.ToString()
    End Function

    Private Function FormatField([field] As String) As String

      ' Escape any quotes with two of itself
      ' Replace any new lines with a space
      ' Wrap content in quotation marks

      Dim containsLineBreakOrDoubleQuotes = [field].Contains(vbCrLf) Or [field].Contains(vbCr) Or [field].Contains(vbLf) Or [field].Contains(vbTab) Or [field].Contains(_separator) Or [field].Contains(ControlChars.Quote)
      ' A tab or separator only causes wrapping; quotes are doubled and line breaks become spaces,
      ' e.g. say "hi" becomes "say ""hi""".
      If containsLineBreakOrDoubleQuotes Then
        Dim value = [field].Replace("""", """""")
        value = value.Replace(vbCrLf, " ")
        value = value.Replace(vbCr, " ")
        value = value.Replace(vbLf, " ")
        value = """" & value & """"
        Return value
      End If
      Return [field]
    End Function
  End Class
End Namespace
