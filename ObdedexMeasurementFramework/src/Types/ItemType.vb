Namespace Types

    Public Class ItemType
        Inherits AbstractType

        Private Shared ReadOnly _empty As New ItemType(Guid.Empty, StandardLabels.Manager.LabelResource("ItemTypeEmpty"))

        Public Sub New(id As Guid, labelResource As LabelResource, category As ItemTypeCategory)
            MyBase.New(id, labelResource)
            Me.Category = category
        End Sub

        ''' <summary>
        ''' An item type without a category of its own gets the uncategorized category, which none
        ''' of the standard categories equals.
        ''' </summary>
        Public Sub New(id As Guid, labelResource As LabelResource)
            Me.New(id, labelResource, StandardItemTypeCategories.Uncategorized)
        End Sub

        Public ReadOnly Property Category As ItemTypeCategory

        Public Shared Function Empty() As ItemType
            Return _empty
        End Function

    End Class

End Namespace
