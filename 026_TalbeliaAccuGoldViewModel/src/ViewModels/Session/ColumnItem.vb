' Represents one selectable grid column whose triple supplies a sensor type and an item type, plus
' an active flag and display position that raise change notifications. The group name and group
' order are derived once from the sensor type, so columns can be grouped and sorted by sensor.
' Items convert to and from ListViewColumnHeader, which lets a column choice move between this
' list model and the grid header model.
Imports GalaSoft.MvvmLight
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.MeasuringSettings
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.Session

    Public Class ColumnItem
        Inherits ViewModelBase

#Region "FIELDS"
        Private _triple As MeasurementItemIdentifierTriple
        Private _isActive As Boolean
        Private _displayIndex As Integer
        Private _groupName As String
        Private _groupOrder As Integer

        ''' <summary>
        ''' The position in this list sets the group order as index plus one, so Multi sorts as 1
        ''' and System as 7, leaving 0 for the favorites group.
        ''' </summary>
        Private Shared ReadOnly _groupOrderMap As New List(Of SensorType) From {
            Sensors.Multi,
            Sensors.IonChamber,
            Sensors.Digitizer,
            Sensors.DoseDiode,
            Sensors.mA,
            Sensors.Light,
            Sensors.System
            }
#End Region

#Region "PROPERTIES"
        Public ReadOnly Property Triple As MeasurementItemIdentifierTriple
            Get
                Return _triple
            End Get
        End Property

        Public ReadOnly Property SensorTypeLabel() As String
            Get
                Return _triple.SensorType.LabelResource.LabelShort
            End Get
        End Property

        Public ReadOnly Property SensorTypeLabelLong() As String
            Get
                Return _triple.SensorType.LabelResource.LabelLong
            End Get
        End Property

        Public ReadOnly Property ItemTypeLabel() As String
            Get
                Return _triple.ItemType.LabelResource.LabelShort
            End Get
        End Property

        Public ReadOnly Property ItemTypeLabelLong() As String
            Get
                Return _triple.ItemType.LabelResource.Label
            End Get
        End Property

        ''' <summary>
        ''' Joins the long item label with the short sensor label through
        ''' AddSensorPostFixIfNotEmpty, unlike ToString, which starts from the short item label.
        ''' </summary>
        Public ReadOnly Property CombinedLabel() As String
            Get
                Return AddSensorPostFixIfNotEmpty(Me.ItemTypeLabelLong)
            End Get
        End Property


        Public Overridable Property IsActive() As Boolean
            Get
                Return _isActive
            End Get
            Set(ByVal newValue As Boolean)
                _isActive = newValue
                RaisePropertyChanged("IsActive")
            End Set
        End Property

        Public Overridable Property DisplayIndex() As Integer
            Get
                Return _displayIndex
            End Get
            Set(ByVal newValue As Integer)
                _displayIndex = newValue
                RaisePropertyChanged("DisplayIndex")
            End Set
        End Property

        Public Property GroupName As String
            Get
                Return _groupName
            End Get
            Protected Set(value As String)
                _groupName = value
            End Set
        End Property

        Public Property GroupOrder As Integer
            Get
                Return _groupOrder
            End Get
            Protected Set(value As Integer)
                _groupOrder = value
            End Set
        End Property

#End Region

#Region "CONSTRUCTOR"
        ''' <summary>
        ''' Defaults to an inactive column with display index -1.
        ''' </summary>
        Public Sub New(triple As MeasurementItemIdentifierTriple)
            Me.New(triple, isActive:=False, displayIndex:=-1)
        End Sub


        ''' <summary>
        ''' Group name and order are computed only here, from the sensor type, and are never
        ''' refreshed, though subclasses may overwrite them through the protected setters.
        ''' </summary>
        Public Sub New(triple As MeasurementItemIdentifierTriple, isActive As Boolean, displayIndex As Integer)
            If triple Is Nothing Then
                Throw New ArgumentNullException("triple")
            End If
            _triple = triple
            _isActive = isActive
            _displayIndex = displayIndex

            'Groups on SensorTypes
            _groupName = GetGroupName(_triple)
            _groupOrder = GetGroupOrder(_triple)
        End Sub

#End Region

#Region "METHODS"
        ''' <summary>
        ''' Digitizer, Null and the empty sensor share one "General" group; every other sensor is
        ''' grouped under its own label.
        ''' </summary>
        Private Shared Function GetGroupName(ByVal triple As MeasurementItemIdentifierTriple) As String
            Dim name As String = triple.SensorType.LabelResource.Label
            If triple.SensorType Is Sensors.Digitizer OrElse triple.SensorType Is Sensors.Null OrElse triple.SensorType Is StandardSensorTypes.EmptySensor Then
                name = "General"
            End If
            Return name
        End Function

        ''' <summary>
        ''' A sensor missing from the map gets the Digitizer's order, 3, which puts Null and the
        ''' empty sensor in the same slot as their "General" group. Example: IonChamber sits at
        ''' index 1, so its order is 2.
        ''' </summary>
        Private Shared Function GetGroupOrder(ByVal triple As MeasurementItemIdentifierTriple) As Integer
            Dim order As Integer = 0
            If _groupOrderMap.Contains(triple.SensorType) Then
                order = _groupOrderMap.IndexOf(triple.SensorType) + 1
            Else
                order = _groupOrderMap.IndexOf(Sensors.Digitizer) + 1
            End If
            Return order
        End Function

        Public Overrides Function ToString() As String
            Return AddSensorPostFixIfNotEmpty(Me.ItemTypeLabel)
        End Function

        ''' <summary>
        ''' A blank or whitespace sensor label leaves the text unchanged; otherwise item label X and
        ''' sensor label Y become "X (Y)".
        ''' </summary>
        Private Function AddSensorPostFixIfNotEmpty(label As String) As String
            If Not String.IsNullOrWhiteSpace(Me.SensorTypeLabel) Then
                label = $"{label} ({Me.SensorTypeLabel})"
            End If
            Return label
        End Function

        ''' <summary>
        ''' Reads the backing fields rather than the overridable properties; MessengerInstance is
        ''' the MvvmLight default because these constructors pass no messenger to ViewModelBase.
        ''' </summary>
        Public Overridable Function ConvertToColumnHeader() As ListViewColumnHeader
            Return New ListViewColumnHeader(_triple, _isActive, _displayIndex, MessengerInstance)
        End Function

        ''' <summary>
        ''' Group values are recomputed from the header's sensor type, so the result is always a
        ''' plain sensor-grouped item, never a favorite.
        ''' </summary>
        Public Shared Function FromColumnHeader(ByVal columnHeader As ListViewColumnHeader) As ColumnItem
            If columnHeader Is Nothing Then
                Throw New ArgumentNullException("columnHeader")
            End If
            Return New ColumnItem(columnHeader.Triple, columnHeader.IsActive, columnHeader.DisplayIndex)
        End Function

        Public Function Copy() As ColumnItem
            Return New ColumnItem(_triple, _isActive, _displayIndex)
        End Function
#End Region

    End Class
End Namespace
