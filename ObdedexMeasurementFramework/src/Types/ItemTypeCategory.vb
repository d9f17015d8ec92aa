Namespace Types

    ''' <summary>
    ''' Category of item types (main results, flags, waves ...). The standard categories are single
    ''' instances, so callers may compare them with Is.
    ''' </summary>
    Public Class ItemTypeCategory
        Inherits AbstractType

        Public Sub New(id As Guid, labelResource As LabelResource)
            MyBase.New(id, labelResource)
        End Sub

    End Class

End Namespace
