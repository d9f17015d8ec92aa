' Holds the position of one selected grid cell as its column's display index and the measurement
' bound to its row, built either from a DataGridCellInfo or from the two values directly.
Imports Obdedex.MeasurementFramework.Measurement
Imports System.Windows.Controls

Namespace Helpers.Session

    Public Class SelectedCell
        Public ReadOnly Property ColumnDisplayIndex As Integer
            Get
                Return _ColumnDisplayIndex
            End Get
        End Property

        Private _ColumnDisplayIndex As Integer

        Public ReadOnly Property RowMeasurement As SingleMeasurement
            Get
                Return _RowMeasurement
            End Get
        End Property

        Private _RowMeasurement As SingleMeasurement

        Public Sub New(input As DataGridCellInfo)
            _ColumnDisplayIndex = input.Column.DisplayIndex
            ' TryCast leaves RowMeasurement as Nothing when the row item is not a
            ' SingleMeasurement.
            _RowMeasurement = TryCast(input.Item, SingleMeasurement)
        End Sub

        Public Sub New(columnDisplayIndex As Integer, rowMeasurement As SingleMeasurement)
            _ColumnDisplayIndex = columnDisplayIndex
            _RowMeasurement = rowMeasurement
        End Sub
    End Class
End Namespace
