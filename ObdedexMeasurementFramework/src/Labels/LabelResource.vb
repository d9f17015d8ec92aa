''' <summary>
''' A label key and the manager that turns it into text (normal, short and long form).
''' </summary>
Public Class LabelResource

    Private ReadOnly _manager As LabelResourceManagerBase

    Public Sub New(identifier As String, manager As LabelResourceManagerBase)
        Me.Identifier = identifier
        _manager = manager
    End Sub

    Public ReadOnly Property Identifier As String

    Public ReadOnly Property Label As String
        Get
            Return _manager.GetLabel(Identifier)
        End Get
    End Property

    Public ReadOnly Property LabelShort As String
        Get
            Return _manager.GetLabelShort(Identifier)
        End Get
    End Property

    Public ReadOnly Property LabelLong As String
        Get
            Return _manager.GetLabelLong(Identifier)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Label
    End Function

End Class
