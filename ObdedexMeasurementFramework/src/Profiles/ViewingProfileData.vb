Imports System.Runtime.Serialization
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.Types

Namespace Profiles
    ''' <summary>
    ''' What a profile is made of: its name and id, the triples of the results it shows (in tile
    ''' or column order) and the size of its grid.
    ''' </summary>
    <DataContract(Name:="ViewingProfileData", [Namespace]:="http://ns.obdedex.de/MMF/")>
    Public Class ViewingProfileData

        Public Sub New()
            Me.New(String.Empty)
        End Sub

        Public Sub New(name As String)
            Me.New(name, Guid.NewGuid())
        End Sub

        Public Sub New(name As String, id As Guid)
            Me.Name = name
            Me.Id = id
            Items = New ObservableCollectionAddRange(Of MeasurementItemIdentifierTriple)
        End Sub

        <DataMember>
        Public Property Name As String

        <DataMember>
        Public Property Id As Guid

        Public Property Items As ObservableCollectionAddRange(Of MeasurementItemIdentifierTriple)

        ''' <summary>
        ''' The triples as stored: the ids of their three types, which find the program's types
        ''' again when read.
        ''' </summary>
        <DataMember(Name:="Items")>
        Private Property StoredItems As List(Of StoredTriple)
            Get
                Return Items.Select(Function(t) New StoredTriple With {.ItemType = t.ItemType.Id, .SensorType = t.SensorType.Id, .DeviceType = t.DeviceType.Id}).ToList()
            End Get
            Set(value As List(Of StoredTriple))
                Items = New ObservableCollectionAddRange(Of MeasurementItemIdentifierTriple)
                Items.ClearAndAdd(value.Select(Function(t) New MeasurementItemIdentifierTriple(KnownAbstractTypes.Find(Of ItemType)(t.ItemType),
                                                                                                 KnownAbstractTypes.Find(Of SensorType)(t.SensorType),
                                                                                                 KnownAbstractTypes.Find(Of DeviceType)(t.DeviceType))))
            End Set
        End Property

        <DataMember>
        Public Property RowCount As Integer

        <DataMember>
        Public Property ColumnCount As Integer

        <DataContract(Name:="Triple", [Namespace]:="http://ns.obdedex.de/MMF/")>
        Private Class StoredTriple
            <DataMember>
            Public Property ItemType As Guid
            <DataMember>
            Public Property SensorType As Guid
            <DataMember>
            Public Property DeviceType As Guid
        End Class
    End Class
End Namespace
