''' <summary>
''' Source of the texts a <see cref="LabelResource"/> shows. A label is read each time it is asked
''' for, so a change of culture shows in labels made before it.
''' </summary>
Public MustInherit Class LabelResourceManagerBase

    Protected Friend MustOverride Function GetLabel(identifier As String) As String
    Protected Friend MustOverride Function GetLabelShort(identifier As String) As String
    Protected Friend MustOverride Function GetLabelLong(identifier As String) As String

    ''' <summary>
    ''' A label resource for the key; its texts are looked up when read.
    ''' </summary>
    Public Function LabelResource(identifier As String) As LabelResource
        Return New LabelResource(identifier, Me)
    End Function

End Class
