' Base for the DataGrid trigger actions: it exposes the attached element as a DataGrid and tags
' columns with a MeasurementItemIdentifierTriple through ObjectTag, which derived actions use to
' find a column again.
Imports System.Windows.Controls
Imports Obdedex.MeasurementFramework.Types
Imports GalaSoft.MvvmLight.Messaging

Namespace Actions.DataGridActions
Public MustInherit Class DataGridTriggerActionBase(Of T As MessageBase)
    Inherits TriggerActionBase(Of T)

    Protected ReadOnly Property Target As DataGrid
        Get
            ' Nothing if the attached element is absent or not a DataGrid.
            Return TryCast(Me.AssociatedObject, DataGrid)
        End Get
    End Property


    Protected Function GetIdentifierTriple(column As DataGridColumn) As MeasurementItemIdentifierTriple
        Return TryCast(ObjectTag.GetTag(column), MeasurementItemIdentifierTriple)
    End Function

    Protected Sub SetIdentifierTriple(column As DataGridColumn, tag As MeasurementItemIdentifierTriple)
        ObjectTag.SetTag(column, tag)
    End Sub
End Class
End Namespace
