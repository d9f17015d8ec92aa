Imports System.Windows.Controls
Imports GalaSoft.MvvmLight.Messaging

''' <summary>
''' Request the collection of selected cells on a specific datagrid.
''' 
''' Consumer expects the message Content to be set.
''' </summary>
Public Class GetSelectedCellsMessage
	Inherits MessageBase

	Private _SelectedCells As IEnumerable(Of DataGridCellInfo)
	''' <summary>
	''' The responder assigns this during Send. The sender reads it afterwards, and it stays Nothing
	''' if no recipient handled the message.
	''' </summary>
	Public Property SelectedCells As IEnumerable(Of DataGridCellInfo)
		Set(value As IEnumerable(Of DataGridCellInfo))
            _SelectedCells = value
        End Set
        Get
            Return _SelectedCells
        End Get
    End Property

End Class
