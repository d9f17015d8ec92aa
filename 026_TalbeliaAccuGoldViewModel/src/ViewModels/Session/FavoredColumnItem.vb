' Shows an existing column under a "Favorites" group while its state stays in the wrapped column:
' IsActive, DisplayIndex and header conversion all go to that column. Its property-change
' notifications are re-raised here, so bindings on the favorite update too.
Imports System.ComponentModel

Namespace ViewModels.Session
    ''' <summary>
    ''' This class provides a wrapper when the item is added to the favorites
    ''' </summary>
    Public Class FavoredColumnItem
        Inherits ColumnItem

#Region "PROPERTIES"
        Private ReadOnly _column As ColumnItem
        Public ReadOnly Property Column() As ColumnItem
            Get
                Return _column
            End Get
        End Property

        ''' <summary>
        ''' The setter raises no notification itself; the wrapped column raises it and
        ''' OnColumnPropertyChanged forwards it.
        ''' </summary>
        Public Overrides Property IsActive() As Boolean
            Get
                Return _column.IsActive
            End Get
            Set(ByVal newValue As Boolean)
                _column.IsActive = newValue
            End Set
        End Property

        Public Overrides Property DisplayIndex() As Integer
            Get
                Return _column.DisplayIndex
            End Get
            Set(ByVal newValue As Integer)
                _column.DisplayIndex = newValue
            End Set
        End Property

#End Region

#Region "CONSTRUCTOR"
        Public Sub New(ByVal column As ColumnItem)
            MyBase.New(column.Triple, column.IsActive, column.DisplayIndex)
            _column = column
            GroupName = "Favorites"
            ' Order 0 sorts the favorites group ahead of every sensor group, which starts at 1.
            GroupOrder = 0
            AddHandler _column.PropertyChanged, AddressOf OnColumnPropertyChanged
        End Sub
#End Region

#Region "EVENTHANDLER"
        Private Sub OnColumnPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
            RaisePropertyChanged(e.PropertyName)
        End Sub
#End Region

#Region "METHODS"
        ''' <summary>
        ''' Delegates so the header reflects the wrapped column's current values rather than those
        ''' copied into the base fields at construction.
        ''' </summary>
        Public Overrides Function ConvertToColumnHeader() As ListViewColumnHeader
            Return _column.ConvertToColumnHeader()
        End Function

#End Region

    End Class
End Namespace
