Imports System.Windows.Controls
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session

Namespace Actions.DataGridActions
    Public Class RemoveColumnAction
        Inherits DataGridTriggerActionBase(Of RemoveColumnMessage)

        Private Shared ReadOnly Log As New Logger(GetType(RemoveColumnAction).FullName)

        Protected Overrides Sub ExecuteAction()
            If Target Is Nothing Then Return

            ' Columns are matched by identifier triple, not by object. If no column matches,
            ' nothing is removed.
            Dim targetColumn = FindColumnHeader(Target, Message.Content)

            If targetColumn IsNot Nothing Then
                Try
                    Log.Debug("Removing column {0}  from target with HashCode {1}.", targetColumn.Header, Target.GetHashCode())
                    ChangeDisplayIndexToLastColumn(targetColumn)
                    ' IndexOf gives the position in the Columns collection, which is not the
                    ' display order changed just above.
                    Dim index = Target.Columns.IndexOf(targetColumn)
                    Target.Columns.RemoveAt(index)
                Catch ex As ArgumentOutOfRangeException
                    Log.Fatal("Removing of Column failed.", ex)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Whenever we remove a column, we move the handle an teh header to the end of the list so 
        ''' that every column follows directly to the tother without room in between. IOW we move the
        ''' corresponding header to the last position
        ''' </summary>
        Private Sub ChangeDisplayIndexToLastColumn(column As DataGridColumn)
            Dim header = TryCast(column.Header, ListViewColumnHeader)
            If header Is Nothing Then Return

            ' Count is taken before removal, so this is the current last position, for example 4
            ' in a grid of 5 columns.
            header.DisplayIndex = Target.Columns.Count - 1
        End Sub

        Private Function FindColumnHeader(dataGrid As DataGrid, columnHeader As ListViewColumnHeader) As DataGridColumn
            ' If several columns share a triple, the first in collection order wins.
            Return dataGrid.Columns.Where(Function(p) GetIdentifierTriple(p).Equals(columnHeader.Triple)).FirstOrDefault
        End Function

    End Class
End Namespace
