''' <summary>
''' Labels given as fixed texts at run time; the same text serves as normal, short and long label.
''' </summary>
Public Class FixedLabelResourceManager
    Inherits LabelResourceManagerBase

    Private ReadOnly _labels As New Dictionary(Of String, String)

    Public Sub AddOrSetLabel(identifier As String, label As String)
        _labels(identifier) = label
    End Sub

    Protected Friend Overrides Function GetLabel(identifier As String) As String
        Dim label As String = Nothing
        Return If(_labels.TryGetValue(identifier, label), label, identifier)
    End Function

    Protected Friend Overrides Function GetLabelShort(identifier As String) As String
        Return GetLabel(identifier)
    End Function

    Protected Friend Overrides Function GetLabelLong(identifier As String) As String
        Return GetLabel(identifier)
    End Function

End Class
