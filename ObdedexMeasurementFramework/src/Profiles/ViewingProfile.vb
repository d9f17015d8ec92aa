Imports System.Runtime.Serialization
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Types

Namespace Profiles
    ''' <summary>
    ''' A layout of results: which results (triples) are shown, in which order, on a grid of Rows
    ''' by Columns tiles (or as the columns of a list).
    ''' </summary>
    <DataContract(Name:="ViewingProfile", [Namespace]:="http://ns.obdedex.de/MMF/", IsReference:=True)>
    <KnownType(GetType(CustomProfile))>
    <KnownType(GetType(AutoProfile))>
    Public Class ViewingProfile
        Implements INotifyPropertyChanged

        <DataMember(Name:="Data")>
        Private ReadOnly _data As ViewingProfileData

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub New(data As ViewingProfileData)
            _data = data
        End Sub

        Public ReadOnly Property Id As Guid
            Get
                Return _data.Id
            End Get
        End Property

        Public Property Name As String
            Get
                Return _data.Name
            End Get
            Set(value As String)
                _data.Name = value
                OnPropertyChanged(NameOf(Name))
            End Set
        End Property

        ''' <summary>
        ''' The triples of the results shown, in order.
        ''' </summary>
        Public ReadOnly Property Items As ObservableCollectionAddRange(Of MeasurementItemIdentifierTriple)
            Get
                Return _data.Items
            End Get
        End Property

        Public Overridable Property Rows As Integer
            Get
                Return _data.RowCount
            End Get
            Set(value As Integer)
                _data.RowCount = value
                OnPropertyChanged(NameOf(Rows))
            End Set
        End Property

        Public Overridable Property Columns As Integer
            Get
                Return _data.ColumnCount
            End Get
            Set(value As Integer)
                _data.ColumnCount = value
                OnPropertyChanged(NameOf(Columns))
            End Set
        End Property

        ''' <summary>
        ''' Takes over the results and grid size of another profile, keeping name and id.
        ''' </summary>
        Friend Sub SetLayout(items As IEnumerable(Of MeasurementItemIdentifierTriple), rows As Integer, columns As Integer)
            Me.Items.ClearAndAdd(items)
            _data.RowCount = rows
            _data.ColumnCount = columns
            OnPropertyChanged(NameOf(Rows))
            OnPropertyChanged(NameOf(Columns))
        End Sub

        Protected Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' A profile the user lays out: the grid size and each tile's result can be changed.
    ''' </summary>
    <DataContract(Name:="CustomProfile", [Namespace]:="http://ns.obdedex.de/MMF/", IsReference:=True)>
    Public Class CustomProfile
        Inherits ViewingProfile

        Public Sub New(data As ViewingProfileData)
            MyBase.New(data)
        End Sub

        ''' <summary>
        ''' A larger grid gets empty tiles for its new cells; a smaller one keeps the results of
        ''' the cells it hides.
        ''' </summary>
        Public Overrides Property Rows As Integer
            Get
                Return MyBase.Rows
            End Get
            Set(value As Integer)
                MyBase.Rows = value
                FillGrid()
            End Set
        End Property

        Public Overrides Property Columns As Integer
            Get
                Return MyBase.Columns
            End Get
            Set(value As Integer)
                MyBase.Columns = value
                FillGrid()
            End Set
        End Property

        Private Sub FillGrid()
            Dim emptyTriple As New MeasurementItemIdentifierTriple(ItemType.Empty(), SensorType.Empty(), DeviceType.Empty())
            While Items.Count < Rows * Columns
                Items.Add(emptyTriple)
            End While
        End Sub

        Public Sub ResetItems(items As IEnumerable(Of MeasurementItemIdentifierTriple))
            Me.Items.ClearAndAdd(items)
        End Sub

        ''' <summary>
        ''' Puts the result (item type, sensor, device type) in the place of the tile showing
        ''' oldIdentifier. Nothing changes when no tile shows it.
        ''' </summary>
        Public Sub ChangeItemType(oldIdentifier As MeasurementItemIdentifierTriple, itemType As ItemType, sensorType As SensorType, deviceType As DeviceType)
            Dim index = Items.IndexOf(oldIdentifier)
            If index < 0 Then Return
            Items(index) = New MeasurementItemIdentifierTriple(itemType, sensorType, deviceType)
        End Sub
    End Class

    ''' <summary>
    ''' The profile the program fits to the sensors of the measurements shown (see
    ''' AutomaticProfileAdjuster).
    ''' </summary>
    <DataContract(Name:="AutoProfile", [Namespace]:="http://ns.obdedex.de/MMF/", IsReference:=True)>
    Public Class AutoProfile
        Inherits ViewingProfile

        Public Sub New(data As ViewingProfileData)
            MyBase.New(data)
        End Sub

        Public Sub New(name As String)
            Me.New(New ViewingProfileData(name))
        End Sub
    End Class

    ''' <summary>
    ''' The profiles the user can choose from.
    ''' </summary>
    <CollectionDataContract(Name:="ViewingProfileCollection", [Namespace]:="http://ns.obdedex.de/MMF/", IsReference:=True)>
    Public Class ViewingProfileCollection
        Inherits ObservableCollection(Of ViewingProfile)
    End Class
End Namespace
