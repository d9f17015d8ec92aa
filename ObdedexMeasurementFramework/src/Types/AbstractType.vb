Namespace Types

    ''' <summary>
    ''' A type known by its Id, with a label. Two types are equal when they are of the same class
    ''' and have the same Id.
    ''' </summary>
    Public MustInherit Class AbstractType

        Protected Sub New(id As Guid, labelResource As LabelResource)
            Me.Id = id
            Me.LabelResource = labelResource
        End Sub

        Public ReadOnly Property Id As Guid

        Public ReadOnly Property LabelResource As LabelResource

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, AbstractType)
            Return other IsNot Nothing AndAlso other.GetType() Is Me.GetType() AndAlso other.Id = Id
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Id.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return If(LabelResource Is Nothing, Id.ToString(), LabelResource.Label)
        End Function

    End Class

End Namespace
