' Adapts a string-based JSON repository to the entity repository contract for session metadata.
' Each public operation converts between SessionMetaInfo and SessionMetaInfoJsonSchema with one of
' the two Convert overloads, then delegates to the wrapped repository. Ids become Guid text, the
' source enum becomes its name and each sensor becomes a fixed key string. GetSensorType and
' GetSensorTypeKey must stay mirror images so that values survive a save and a reload.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.Journal.Persistence
Imports Talbelia.Devices.AccuGold.Definitions

Public Class SessionMetaInfoJsonStorage
    Implements IEntityRepository(Of SessionMetaInfo)

    Private Shared ReadOnly _log As Logger = New Logger()
    Private ReadOnly _repository As IRepository(Of SessionMetaInfoJsonSchema)

    Public Sub New(ByVal repository As IRepository(Of SessionMetaInfoJsonSchema))
        _repository = repository
    End Sub

    ''' <summary>
    ''' Chains to the other constructor, building the JSON file repository over the given file
    ''' system abstraction and journal directory.
    ''' </summary>
    Public Sub New(fileSystem As IO.Abstractions.IFileSystem, journalDirectoryPath As String)
        Me.New(New SessionMetaInfoJsonRepository(New FileSystemWrapper(fileSystem), journalDirectoryPath))
    End Sub

    ''' <summary>
    ''' Guid.Parse throws when the stored id is not valid Guid text, so one bad record fails the
    ''' whole conversion. Sensors is a deferred Select: GetSensorType runs on every enumeration, and
    ''' a Nothing sensor list throws ArgumentNullException.
    ''' </summary>
    Private Function Convert(item As SessionMetaInfoJsonSchema) As SessionMetaInfo
        Return New SessionMetaInfo() With {
            .Id = Guid.Parse(item.SessionId),
            .CreatedAt = item.CreatedAt,
            .UpdatedAt = item.UpdatedAt,
            .LastMeasurementAddedAt = item.LastMeasurementAddedAt,
            .Filename = item.Filename,
            .Title = item.Title,
            .MeasurementCount = item.MeasurementCount,
            .Source = GetSource(item.Source),
            .Sensors = item.Sensors.Select(Function(x) GetSensorType(x))
        }
    End Function

    Private Function GetSource(input As String) As SessionSource
        Dim result As SessionSource

        ' TryParse accepts a case-sensitive member name or numeric text. Nothing, empty or
        ' unrecognised text yields SessionSource.Unknown instead of an exception.
        If (System.Enum.TryParse(input, result)) Then
            Return result
        End If

        Return SessionSource.Unknown
    End Function

    Private Function GetSensorType(input As String) As SensorType
        ' Unrecognised keys fall through to Sensors.Null, so an unfamiliar sensor never fails the
        ' read but is kept only as Null. Note that SensorTypeLuminance maps to Sensors.Light.
        Select Case input
            Case "SensorTypeDigitizer"
                Return Sensors.Digitizer
            Case "SensorTypeIonChamber"
                Return Sensors.IonChamber
            Case "SensorTypeDAPChamber"
                Return Sensors.DAPChamber
            Case "SensorTypeDLPChamber"
                Return Sensors.DLPChamber
            Case "SensorTypeDoseDiode"
                Return Sensors.DoseDiode
            Case "SensorTypeMulti"
                Return Sensors.Multi
            Case "SensorTypemA"
                Return Sensors.mA
            Case "SensorTypeLuminance"
                Return Sensors.Light
            Case "SensorTypeIlluminance"
                Return Sensors.Illuminance
            Case "SensorTypeDAPCheckPlus"
                Return Sensors.DAPCheckPlus
            Case "SensorTypeDynalyzer"
                Return Sensors.Dynalyzer
            Case "SensorTypeNull"
                Return Sensors.Null
            Case Else
                Return Sensors.Null
        End Select
    End Function

    ''' <summary>
    ''' Source is written as its enum member name, so renaming a SessionSource member makes older
    ''' files read back as Unknown.
    ''' </summary>
    Private Function Convert(item As SessionMetaInfo) As SessionMetaInfoJsonSchema
        Return New SessionMetaInfoJsonSchema() With {
            .SessionId = item.Id.ToString(),
            .CreatedAt = item.CreatedAt,
            .UpdatedAt = item.UpdatedAt,
            .LastMeasurementAddedAt = item.LastMeasurementAddedAt,
            .Filename = item.Filename,
            .Title = item.Title,
            .MeasurementCount = item.MeasurementCount,
            .Source = item.Source.ToString(),
            .Sensors = item.Sensors.Select(Function(x) GetSensorTypeKey(x))
        }
    End Function

    Private Function GetSensorTypeKey(input As SensorType) As String
        ' Matches on Id rather than on the instance, so any SensorType carrying a known Id gets
        ' its key. Unknown Ids are written as SensorTypeNull. For example, Light writes
        ' SensorTypeLuminance, which GetSensorType reads back as Light.
        Select Case input.Id
            Case Sensors.Digitizer.Id
                Return "SensorTypeDigitizer"
            Case Sensors.IonChamber.Id
                Return "SensorTypeIonChamber"
            Case Sensors.DAPChamber.Id
                Return "SensorTypeDAPChamber"
            Case Sensors.DLPChamber.Id
                Return "SensorTypeDLPChamber"
            Case Sensors.DoseDiode.Id
                Return "SensorTypeDoseDiode"
            Case Sensors.Multi.Id
                Return "SensorTypeMulti"
            Case Sensors.mA.Id
                Return "SensorTypemA"
            Case Sensors.Light.Id
                Return "SensorTypeLuminance"
            Case Sensors.Illuminance.Id
                Return "SensorTypeIlluminance"
            Case Sensors.DAPCheckPlus.Id
                Return "SensorTypeDAPCheckPlus"
            Case Sensors.Dynalyzer.Id
                Return "SensorTypeDynalyzer"
            Case Sensors.Null.Id
                Return "SensorTypeNull"
            Case Else
                Return "SensorTypeNull"
        End Select
    End Function

    Public Function DeleteAll() As Task Implements IEntityRepository(Of SessionMetaInfo).DeleteAll
        Throw New NotImplementedException()
    End Function

    Public Async Function AddOrUpdateItem(item As SessionMetaInfo) As Task Implements IEntityRepository(Of SessionMetaInfo).AddOrUpdateItem
        ' Both adding and updating go through AddItemAsync. Whether an existing record with the
        ' same SessionId is replaced is decided by the repository.
        Await _repository.AddItemAsync(Convert(item))
    End Function

    Public Async Function AddOrUpdateItems(items As IEnumerable(Of SessionMetaInfo)) As Task Implements IEntityRepository(Of SessionMetaInfo).AddOrUpdateItems
        ' The projection is passed lazily, so Convert runs only as the repository enumerates the
        ' items.
        Await _repository.AddItemsAsync(items.Select(Function(x) Convert(x)))
    End Function

    Public Async Function Delete(item As SessionMetaInfo) As Task _
        Implements IEntityRepository(Of SessionMetaInfo).Delete
        Await _repository.DeleteItemAsync(Convert(item))
    End Function

    Public Async Function Initialize() As Task _
        Implements IEntityRepository(Of SessionMetaInfo).Initialize
        ' ConfigureAwait(False) lets the rest of this method resume without the caller's
        ' synchronization context.
        Await _repository.Init().ConfigureAwait(False)
    End Function

    Public Async Function GetAll() As Task(Of IEnumerable(Of SessionMetaInfo)) _
        Implements IEntityRepository(Of SessionMetaInfo).GetAll
        ' Returns a deferred projection. Each enumeration by the caller re-runs Convert, building
        ' new SessionMetaInfo objects and parsing the ids again, so an invalid id surfaces only
        ' when the result is enumerated.
        Return (Await _repository.GetAllItemsAsync()).Select(Function(x) Convert(x))
    End Function

End Class
