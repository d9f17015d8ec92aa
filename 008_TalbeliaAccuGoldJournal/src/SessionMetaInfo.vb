' Holds the descriptive data for one recorded session: identity, title, timestamps, measurement
' count, sensor list, origin and file name. It is a plain mutable entity. Every property reads or
' writes its backing field without validation or defaults, so callers decide which values fit
' together, such as whether UpdatedAt follows CreatedAt.
Imports Obdedex.MeasurementFramework.Types

Public Class SessionMetaInfo
    Implements IEntity

    ''' <summary>
    ''' Backs the Id property that IEntity requires, so the interface's identifier and the session
    ''' identifier are always the same value.
    ''' </summary>
    Private _SessionId As Guid
    Private _Title As String
    Private _CreatedAt As DateTimeOffset
    Private _UpdatedAt As DateTimeOffset
    Private _LastMeasurementAddedAt As DateTimeOffset
    Private _MeasurementCount As Integer
    ''' <summary>
    ''' Keeps whatever sequence the setter receives, including a lazily evaluated query that re-runs
    ''' each time it is enumerated. Nothing is also accepted and stored.
    ''' </summary>
    Private _Sensors As IEnumerable(Of SensorType)
    Private _Source As SessionSource
    Private _Filename As String

    Public Property Id As Guid Implements IEntity.Id
        Get
            Return _SessionId
        End Get
        Set(value As Guid)
            _SessionId = value
        End Set
    End Property

    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property

    Public Property CreatedAt As DateTimeOffset
        Get
            Return _CreatedAt
        End Get
        Set(value As DateTimeOffset)
            _CreatedAt = value
        End Set
    End Property

    Public Property UpdatedAt As DateTimeOffset
        Get
            Return _UpdatedAt
        End Get
        Set(value As DateTimeOffset)
            _UpdatedAt = value
        End Set
    End Property

    Public Property LastMeasurementAddedAt As DateTimeOffset
        Get
            Return _LastMeasurementAddedAt
        End Get
        Set(value As DateTimeOffset)
            _LastMeasurementAddedAt = value
        End Set
    End Property

    Public Property MeasurementCount As Integer
        Get
            Return _MeasurementCount
        End Get
        Set(value As Integer)
            _MeasurementCount = value
        End Set
    End Property

    Public Property Sensors As IEnumerable(Of SensorType)
        Get
            Return _Sensors
        End Get
        Set(value As IEnumerable(Of SensorType))
            _Sensors = value
        End Set
    End Property

    Public Property Source As SessionSource
        Get
            Return _Source
        End Get
        Set(value As SessionSource)
            _Source = value
        End Set
    End Property

    Public Property Filename As String
        Get
            Return _Filename
        End Get
        Set(value As String)
            _Filename = value
        End Set
    End Property
End Class
