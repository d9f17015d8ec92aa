' Removes from the target grid the column whose identifier triple matches the triple of the header
' sent in the message. Before the column is removed, its header's display index is moved to the
' last position. Nothing happens when there is no target or no column matches.
Option Strict On
Option Explicit On

Imports System.Windows.Controls
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session
Namespace Actions.DataGridActions

	Public Class RemoveColumnAction
		Inherits DataGridTriggerActionBase(Of RemoveColumnMessage)

		Private Shared ReadOnly Log As Logger = New Logger(GetType(RemoveColumnAction).FullName)

		Protected Overrides Sub ExecuteAction()
            If Target IsNot Nothing Then
                Dim removedColumn = FindColumnHeader(Target, Message.Content)
                If Not removedColumn Is Nothing Then

                    Try
                        Log.Debug("Removing column {0}  from target with HashCode {1}.", removedColumn.Header, Target.GetHashCode())

                        ' Set displayIndex of the removed column to last
                        ChangeDisplayIndexToLastColumn(removedColumn)
                        ' The index is taken from the current column list, so it is valid when
                        ' RemoveAt runs. An ArgumentOutOfRangeException raised here is logged as
                        ' fatal and not rethrown.
                        Dim removedIndex = Target.Columns.IndexOf(removedColumn)
                        Target.Columns.RemoveAt(removedIndex)
                    Catch ex As ArgumentOutOfRangeException
                        Log.Fatal("Removing of Column failed.", ex)
                    End Try


                End If
            End If
		End Sub

		''' <summary>
		''' Changes the displayIndex of the column
		''' </summary>
		''' <param name="column">The column to move to the last position.</param>
		Private Sub ChangeDisplayIndexToLastColumn(column As DataGridColumn)
			Dim header = TryCast(column.Header, ListViewColumnHeader)
			If Not header Is Nothing Then
				' The count is read before the removal. With 5 columns, the header gets display
				' index 4. The DisplayIndex set here belongs to the ListViewColumnHeader object,
				' not to the DataGridColumn.
				header.DisplayIndex = Target.Columns.Count - 1
			End If
		End Sub

		Private Function FindColumnHeader(dataGrid As DataGrid, columnHeader As ListViewColumnHeader) As DataGridColumn
			' FirstOrDefault returns Nothing when no column's triple equals the header's triple,
			' and ExecuteAction then skips the removal.
			Return dataGrid.Columns.Where(Function(col) GetIdentifierTriple(col).Equals(columnHeader.Triple)).FirstOrDefault()
		End Function

	End Class
End Namespace
